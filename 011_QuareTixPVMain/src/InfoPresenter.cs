/*
 * Supplies the data behind an information dialog with program, company, license, file-version and
 * registration details. Most values are read straight from ProgramConfiguration on each access,
 * and FileList builds a fresh list of name, version and date entries. Registration text comes from
 * RegInfoFT, which creates a new KsViewLoader each time and replaces two placeholders with
 * localized labels. Register runs the loader's registration step and then passes newly read info
 * to the view supplied in the constructor.
 */
namespace QuareTix.PV.Main
{
	using System;
	using System.Collections.Generic;
	using System.Diagnostics;
	using System.Drawing;
	using System.IO;
	using System.Linq;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;
	using QuareTix.Common;
	using QuareTix.PV;
	using QuareTix.PV.ViewModels;
	using DB;
	using Properties;

    public class InfoPresenter : IInfoPresenter
	{
		/// <summary>
		/// View given at construction; only Register writes to it.
		/// </summary>
		private IInfoView _View;
		/// <summary>
		/// Backing field for ActiveTab; it holds whatever tab index the caller passes, with no
		/// range check.
		/// </summary>
		private int _activeTab;

		[MethodImpl(MethodImplOptions.NoInlining)]
		public InfoPresenter(int tab, IInfoView view)
		{
			this.ActiveTab = tab;
			this._View = view;
		}

		public Bitmap AppIcon =>
			ProgramConfiguration.ProgramInfo.ApplicationIcon.ToBitmap();

		public ICompany CompanyInfo =>
			ProgramConfiguration.ProgramInfo.CompanyInfo;

		public bool HasKopierschutz =>
			ProgramConfiguration.ProgramInfo.HasLicenseManager;

		public string CopyRightOtherModules
		{
			get
			{
				string str = "";
				string str2 = str + "MeteoSyn" + Environment.NewLine;
				str2 = str2 + " " + "Copyright " + "\x00a9" + " 2022 Northwind Solar AG" + Environment.NewLine;
				str2 = str2 + " " + string.Format("{0} Northwind Solar AG, Austrian Institute of Technology AIT, GeoSphere Austria", Resources.RS_MeteodatenVon) + Environment.NewLine;
				str2 = str2 + Environment.NewLine;
				str2 = str2 + Environment.NewLine;
				str2 = str2 + "AdressExtractor";
				str2 = str2 + " " + "Copyright " + "\x00a9" + " 2017 Northwind Solar AG" + Environment.NewLine;
				str2 = str2 + " " + string.Format("{0} Northwind Solar AG, TomTom International B.V.", Resources.RS_PLZSucheVon) + Environment.NewLine;
				str2 = str2 + Environment.NewLine;
				str2 = str2 + Environment.NewLine;
				str2 = str2 + "RoofAnalysis";
				str2 = str2 + " " + "Copyright " + "\x00a9" + " 2023 2017 Northwind Solar AG" + Environment.NewLine;
				str2 = str2 + " " + string.Format("{0} Northwind Solar AG, Nearmap Australia Pty Ltd", Resources.RS_PhotoplanVon) + Environment.NewLine;
				return str2;
			}
		}

		public bool HasLicenseAgreement
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
			{
				// The getter reads a feature setting, and the setter discards its value, so the
				// feature setting alone decides the result.
				return ProgramConfiguration.FeatureSettings.Inst.ShowButtonStandardTerms;
			}
			[MethodImpl(MethodImplOptions.NoInlining)]
			set
			{
			}
		}

		public string ImageCompanyPath =>
			ProgramConfiguration.ConfigInfo.ImageCompanyPath;

		public string LicensePath =>
			ProgramConfiguration.ConfigInfo.LizenzPath;

		public string ProductName =>
			ProgramConfiguration.ProgramInfo.ProductName;

		public string ProgrammNameVersionRelease =>
			ProgramConfiguration.ProgramInfo.ProgrammNameVersionRelease;

		public int ActiveTab { [MethodImpl(MethodImplOptions.NoInlining)] get => _activeTab; [MethodImpl(MethodImplOptions.NoInlining)] set => _activeTab = value; }

		[MethodImpl(MethodImplOptions.NoInlining)]
		public List<ProgrammFileInfo> FileList()
		{
			List<ProgrammFileInfo> list = new List<ProgrammFileInfo>();
			// The first entry describes the running executable: its file version comes from its
			// version resource and its date from the file's last write time.
			ProgrammFileInfo item = new ProgrammFileInfo {
				Name = ProgramConfiguration.ProgramInfo.ExeName,
				Version = FileVersionInfo.GetVersionInfo(Application.ExecutablePath).FileVersion,
				ChangedDate = $"{new FileInfo(Application.ExecutablePath).LastWriteTime}"
			};
			list.Add(item);
			// The second entry uses the database's own version record, read through a new loader,
			// rather than file metadata.
			DbVersionViewModel databaseVersionInfo = new PVDBViewLoader().GetDatabaseVersionInfo();
			ProgrammFileInfo info2 = new ProgrammFileInfo {
				Name = ProgramConfiguration.ConfigInfo.DbFile,
				Version = databaseVersionInfo.VersionString,
				ChangedDate = $"{databaseVersionInfo.UpdatedAt}"
			};
			list.Add(info2);
			// The third entry takes its name, version and date from a weather-module wrapper
			// created with an empty string and true.
			Meteo.MeteoSynWrapper wrapper = new Meteo.MeteoSynWrapper(string.Empty, true);
			ProgrammFileInfo info3 = new ProgrammFileInfo {
				Name = wrapper.Name,
				Version = wrapper.GetVersionInfo(),
				ChangedDate = $"{wrapper.LastWriteTime()}"
			};
			list.Add(info3);
			// Adds DLLs in the startup folder whose full path contains "PVSOL", with a
			// case-sensitive match, then every .tif file in the Kacheln subfolder.
			// Directory.GetFiles throws if that subfolder is missing, and files without a version
			// resource get a null Version.
			IEnumerable<string> first = Directory.GetFiles(ProgramConfiguration.ConfigInfo.StartUpDir, "*.dll").Where<string>(f => f.Contains("PVSOL"));
			IEnumerable<string> second = from f in first select f;
			second = Enumerable.Concat<string>(second, Directory.GetFiles(Path.Combine(ProgramConfiguration.ConfigInfo.StartUpDir, "Kacheln"), "*.tif"));
			foreach (string str in second)
			{
				FileInfo info4 = new FileInfo(str);
				ProgrammFileInfo info5 = new ProgrammFileInfo {
					Name = info4.Name,
					Version = FileVersionInfo.GetVersionInfo(str).FileVersion,
					ChangedDate = $"{info4.LastWriteTime}"
				};
				list.Add(info5);
			}
			return list;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private KsViewLoader KS()
		{
			// Each call creates a new loader bound to the PV domain. Its help callback ignores its
			// argument and opens the registration help topic.
			KsViewLoader loader = new KsViewLoader(ProgramConfiguration.ProgramInfo.DomainPv)
			{
				OnShowHelp = _ => new ProgramConfiguration.ConfigController().ShowHelp(ProgramConfiguration.HelpIDs.Registrierung)
			};
			return loader;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		private LicenseInfo RegInfoFT()
		{
			LicenseInfo info = new LicenseInfo();
			KsViewLoader loader = this.KS();
			List<string> regInfo = loader.GetRegInfo();
			// Edits the returned list in place, so "$SNTxt$: 123" becomes the localized
			// serial-number label followed by ": 123".
			for (int i = 0; i < regInfo.Count; i++)
			{
				regInfo[i] = regInfo[i].Replace("$SNTxt$", Resources.RS_Seriennummer);
				regInfo[i] = regInfo[i].Replace("$FSTxt$", Resources.RS_Freischaltung);
			}
			info.DelphiRegistrationText = regInfo;
			return info;
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void Activate()
		{
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void ChangeRegistration()
		{
			this.Register();
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void DeleteRegistration()
		{
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void Register()
		{
			// Reg and RegInfoFT use separate loader instances, so the view receives registration
			// info read after Reg has finished.
			this.KS().Reg();
			this._View.SetRegistrationValues(this.RegInfoFT());
		}

		/// <summary>
		/// Nothing is cached: each read builds a new loader and a new list of text lines.
		/// </summary>
		LicenseInfo IInfoPresenter.RegistrationInfo =>
			this.RegInfoFT();
	}
}
