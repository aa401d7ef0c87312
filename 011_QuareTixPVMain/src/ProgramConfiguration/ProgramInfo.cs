/*
 * Holds process-wide program metadata as static properties that start empty and are filled by
 * assignment at run time, and builds display strings, a mutex name and an icon from them. Several
 * getters combine these values when read, so they must be assigned before use. CanLoadProjectFile
 * first maps legacy program ids to current ones through UpdateOldProgramId, then decides
 * compatibility by comparing the file's id with the running ProgrammId. A nested class carries
 * company contact data with every field defaulting to empty.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

namespace QuareTix.PV.Main.ProgramConfiguration
{
  /// <summary>
  /// Statics Variables for Program Information
  /// </summary>
  public static class ProgramInfo
  {
    #region properties

    /// <summary>
    /// Gets the application icon.
    /// </summary>
    /// <value>
    /// The application icon.
    /// </value>
    public static Icon ApplicationIcon
    {
      get
      {
        // Extracts the icon from the assembly file that contains this class, as located by
        // ExeNameWithPath.
        return Icon.ExtractAssociatedIcon(ExeNameWithPath);
      }
    }

    /// <summary>
    /// Stays null until assigned; a new CompanyInformation starts with all its text fields empty.
    /// </summary>
    public static CompanyInformation CompanyInfo { get; set; }

    public static bool CompanyLogoVisible { get; set; }

    public static string CompanyName { get; set; }

    public static bool CopyRightInSplashVisible { get; set; }

    /// <summary>
    /// Like the other settable numeric properties, reads 0 until assigned.
    /// </summary>
    public static double DbVersion { get; set; }

    public static double DbVersionConsumption { get; set; }

    public static string DocumentsRootDir { get; set; }

    public static string DomainPv
    {
      get { return "energysoft.de"; }
    }

    public static string ExeName
    {
      get
      {
        // Any failure, such as a missing assembly location, yields a fresh random Guid string, so
        // the result is never empty but differs on each failing call.
        try
        {
          var info = new FileInfo(Assembly.GetAssembly(typeof(ProgramInfo)).Location);
          return Path.GetFileName(info.FullName);
        }
        catch
        { return Guid.NewGuid().ToString(); }
      }
    }

    public static string[] ExtensionPaths { get; set; }

    public static double FileVersion { get; set; }

    public static bool HasLicenseAndIsTrial
    {
      get
      {
        // Builds a new model on every read and returns true when that model reports not
        // registered.
        return !new QuareTix.Common.KsModel(DomainPv).IsRegistered;
      }
    }

    public static bool HasLicenseManager
    {
      get
      {
        var value = true;
        return value;
      }
    }

    public static string IniName { get; set; }

    public static string Major { get; set; }

    public static string MeteoData { get; set; }

    public static string Minor { get; set; }

    public static string MutexName
    {
      // The product name has one resource substring removed before formatting with Major and
      // Minor, so ProductName must be set or Replace throws.
      get { return string.Format(Main.Resources.Program_MutexName, ProductName.Replace(Main.Resources.RS_PVSOL, string.Empty), Major, Minor); }
    }

    public static string ProductName { get; set; }

    public static string ProgramNameLong
    {
      get
      {
        // The resource key is a fixed prefix plus the trimmed Application setting; an unknown key
        // makes GetObject return null, and ToString then throws.
        return Properties.Resources.ResourceManager.GetObject("RS_Programnamecc" + Properties.Settings.Default.Application.Trim()).ToString();
      }
    }

    public static string ProgrammId { get; set; }

    public static string ProgrammMajorAndMinor
    {
      get
      {
        return string.Format(Main.Resources.Program_ProgrammMajorAndMinor, DocumentsRootDir, Major, Minor);
      }
    }

    public static string ProgrammNameVersionRelease
    {
      get
      {
        // With Major "9", Minor "0" and ReleaseName "R3" this gives ProductName followed by " V9.0
        // Release R3".
        var programNameVersionRelease = ProductName + " " + VersionAndReleaseOnly;
        if (HasLicenseAndIsTrial)
        {
          // The trial wrapping is checked on every read, so each read constructs a new license
          // model.
          programNameVersionRelease = string.Format(Resources.Trialprogram, programNameVersionRelease, Properties.Resources.RS_Trialversion);
        }

        return programNameVersionRelease;
      }
    }

    public static string ProgrammServerUpdateName { get; set; }

    public static string ProgrammVersion { get; set; }

    public static Guid PrototypeBat { get; set; }

    public static Guid PrototypeBatInv { get; set; }

    public static Guid PrototypeGenerator { get; set; }

    public static Guid PrototypeInv { get; set; }

    public static Guid PrototypePvModule { get; set; }

    public static string ReleaseName { get; set; }

    public static int SplashStartY { get; set; }

    private static string VersionAndReleaseOnly
    {
      get
      {
        // Unset values format as empty text, so with nothing assigned the result is "V. Release ".
        var versionAndReleaseOnly = string.Format("V{0}.{1} Release {2}", Major, Minor, ReleaseName);
        return versionAndReleaseOnly;
      }
    }

    private static Dictionary<string,string> Dic4ProgramIdsUpdate { get; set; }

    #endregion properties

    #region Methods


	/// <summary>
	/// Determines whether the [can load pv sol project file] [the specified prog id].
	/// </summary>
	/// <param name="progId">The prog id.</param>
	/// <param name="versionsnummer">The versionsnummer.</param>
	/// <param name="systemType">Type of the system.</param>
	/// <returns>
	///   <c>true</c> if [can load pv sol project file] [the specified prog id]; otherwise, <c>false</c>.
	/// </returns>
	public static bool CanLoadProjectFile(string progId, float versionsnummer, string systemType)
    {
      // Files older than version 3 are rejected outright, so 2.9 fails and 3.0 continues.
      if (versionsnummer < 3f)
      {
        return false;
      }

      // This is a substring check run on the raw id before legacy mapping, so any id containing
      // that text is refused, and a null progId throws here.
      if (progId.Contains("PVSOLPremCalc"))
      {
        return false;
      }

      // Legacy names are normalized first so the comparisons below see current ids.
      progId = ProgramInfo.UpdateOldProgramId(progId);

      // Requires ProgrammId to be set, or Equals throws a NullReferenceException.
      if (ProgramInfo.ProgrammId.Equals("PVSOLPremium"))
      {
        return !progId.Equals("PVSOLPremCalc");
      }
      else if (ProgramInfo.ProgrammId.Equals("PVSyst"))
      {
        if (progId.Equals("PVSOLPremium"))
        {
          // The system type matters only in this branch and only for this file id.
          if (("D" == systemType) || ("DC" == systemType) ||
              ("PD=" == systemType))
          {
            return true;
          }
        }

        return !progId.Equals("PVSim") && !progId.Equals("PVPremCalc");
      }
      else if (ProgramInfo.ProgrammId.Equals("PVSim"))
      {
        return !progId.Equals("PVSyst") && !progId.Equals("PVPremCalc") && !progId.Equals("PVSOLPremium");
      }

      // Any other running program loads only files whose id matches its own exactly, with
      // case-sensitive comparison.
      return ProgramInfo.ProgrammId.Equals(progId);
    }
	/// <summary>
	/// Updates the type of the old program.
	/// </summary>
	/// <param name="programId">The program id.</param>
	/// <returns></returns>
	public static string UpdateOldProgramId(string programId)
    {
      // The lookup table is built lazily on the first call and reused afterwards.
      if (ProgramInfo.Dic4ProgramIdsUpdate == null)
      {
        var oldProgramIds = new Dictionary<string, string>
                             {
                               { "01 - PVSOL premium", "PVSOLPremium" },
                               { "PVsim Green Edition", "PVPremCalc" },
                               { "PVsim Standard Edition", "PVSim" },
                               { "Harvest Time Premium", "PVSOLPremium" },
                               { "PVsyst Standard Edition", "PVSyst" },
                               { "GeoPVre", "PVSOLPremium" }
                             };
        ProgramInfo.Dic4ProgramIdsUpdate = oldProgramIds;
      }

      // Ids not in the table come back unchanged; lookup uses the default case-sensitive comparer,
      // and a null id throws ArgumentNullException.
      if (ProgramInfo.Dic4ProgramIdsUpdate.ContainsKey(programId))
      {
        programId = ProgramInfo.Dic4ProgramIdsUpdate[programId];
      }

      return programId;
    }

    private static string ExeNameWithPath
    {
      get
      {
        // The path of the assembly that defines ProgramInfo, which is the file whose icon
        // ApplicationIcon returns.
        return Assembly.GetAssembly(typeof(ProgramInfo)).Location;
      }
    }

    #endregion Methods

    #region Nested Types

    /// <summary>
    /// Holds all Company Information
    /// </summary>
    public class CompanyInformation : QuareTix.Common.ICompany
    {
      /// <summary>
      /// Initializes a new instance of the <see cref="CompanyInformation"/> class.
      /// </summary>
      public CompanyInformation()
      {
        // Every contact field starts empty rather than null, so readers can use them without null
        // checks until a setter assigns null.
        this.Address1 = string.Empty;
        this.Address2 = string.Empty;
        this.Address3 = string.Empty;
        this.Company = string.Empty;
        this.Email = string.Empty;
        this.Fax = string.Empty;
        this.Internet = string.Empty;
        this.Phone = string.Empty;
      }

      #region ICompany Members

      public string Address1
      {
        get;
        set;
      }

      public string Address2
      {
        get;
        set;
      }

      public string Address3
      {
        get;
        set;
      }

      public string Company { get; set; }

      public string Email { get; set; }

      public string Fax { get; set; }

      public string Internet { get; set; }

      public string Phone { get; set; }

      #endregion ICompany Members
    }

    #endregion Nested Types
  }
}
