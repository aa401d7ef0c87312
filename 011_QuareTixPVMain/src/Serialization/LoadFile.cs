/*
 * Checks project archives before loading and unpacks them. TestIfCanLoad runs IsFileLocked and
 * then TestFileVersion, stopping at the first failure; both show their own message box, so callers
 * only act on the returned bool. TestFileVersion extracts the archive into a uniquely named
 * scratch folder, reads the project data, and checks application, version and system type against
 * ProgramInfo before the folder is removed. Unzip clears all photo plans and extracts the archive
 * into ConfigInfo.TempDir.
 */
using System;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Main.Serialization
{
  /// <summary>
  /// Isolates code from load file
  /// </summary>
  public static class LoadFile
  {
    [MethodImpl( MethodImplOptions.NoInlining )]
    public static bool TestFileVersion(string fileName)
    {
        PVData data;
      try
      {
        // Any exception while extracting or reading is reported to the user as a corrupt file.
        data = UnzipProjectData(fileName);
      }
      catch(Exception)
      {
        MessageBox.Show(string.Format(Resources.RS_DateiKorrupt, fileName));
        return false;
      }
      if(data == null)
      {
        MessageBox.Show(string.Format(Resources.RS_DateiKorrupt, fileName));
        return false;
      }

      if(!ProgramInfo.CanLoadProjectFile(data.Applikation, data.Versionsnummer.ToFloat(), data.AnlagenTyp.SystemType))
      {
        MessageBox.Show(Resources.RS_DieDateiKannNichtInDieserProgammversionGeladenWerden);
        return false;
      }

      // A file newer than the program is rejected, e.g. program FileVersion 5.0 and file version
      // 5.1 fails, while 4.9 passes.
      if(ProgramInfo.FileVersion < data.Versionsnummer.ToFloat())
      {
        MessageBox.Show(Resources.RS_FehlerBeimLadenFalscheDateiversion);
        return false;
      }
      return true;
    }

    [MethodImpl( MethodImplOptions.NoInlining )]
    public static bool IsFileLocked(string fileName)
    {
      bool fileLocked = false;

      try
      {
        // Opening for read and write throws when the file is missing, read-only or held by another
        // process; every such exception below counts as locked.
        using(FileStream fileStream = new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite))
        {
          fileLocked = !fileStream.CanWrite;
        }
      }
      catch(Exception)
      {
        fileLocked = true;
      }
      if(fileLocked)
      {
        MessageBox.Show(Resources.RS_WriteHasPermission + fileName);
      }
      return fileLocked;
    }

    [MethodImpl( MethodImplOptions.NoInlining )]
    private static PVData UnzipProjectData( string fileName )
    {
      Zipper zipper = new Zipper();

      // A new GUID-named folder beside TempDir keeps this trial extraction from overwriting the
      // working files in TempDir.
      DirectoryInfo directoryInfo = Directory.CreateDirectory(Path.Combine(Directory.GetParent(ConfigInfo.TempDir).FullName, Guid.NewGuid().ToString()));
      try
      {
        zipper.UnzipFiles(fileName, directoryInfo.FullName);

        // The project data file inside the archive is found by the file name part of
        // ConfigInfo.ProjectPath.
        PVData data = Load.LoadProjectFile(Path.Combine(directoryInfo.FullName, Path.GetFileName(ConfigInfo.ProjectPath)));
        return data;
      }
      finally
      {
        // Cleanup failures are swallowed so they cannot replace the returned data or the original
        // exception.
        try
        {
          directoryInfo.Delete(true);
        }
        catch(Exception)
        {
        }
      }
    }

    [MethodImpl( MethodImplOptions.NoInlining )]
    public static bool TestIfCanLoad(string fn)
    {
      // When the file is locked, the version check and its extraction are skipped.
      if(IsFileLocked(fn))
      {
        return false;
      }
      if(!TestFileVersion(fn))
      {
        return false;
      }
      return true;
    }

    [MethodImpl( MethodImplOptions.NoInlining )]
    public static void Unzip(string fileName)
    {
      Zipper zipper = new Zipper();
      
      // The existence check comes first, so a missing file leaves existing photo plans untouched.
      if(!File.Exists(fileName))
      {
        throw new FileNotFoundException(Path.GetFullPath(fileName));
      }
      PhotoPlan.DeleteAll();
      zipper.UnzipFiles(fileName, ConfigInfo.TempDir);
    }
  }
}
