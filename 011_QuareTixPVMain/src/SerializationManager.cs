/*
 * Runs the file dialogs for saving and opening projects, checks that a chosen file exists and can
 * be loaded, and copies the user database to a chosen place. A static directory field is shared by
 * all instances. The save and open dialogs set it to the folder of the last chosen file, and
 * OpenFileDir falls back to the user projects folder while it is unset. The dialog methods return
 * the chosen path, or an empty string when the user cancels.
 */
namespace QuareTix.PV.Main
{
    using System;
    using System.IO;
    using System.Windows.Forms;
    using System.Text.RegularExpressions;
    using QuareTix.PV.Main.GUI;
    using QuareTix.PV.Main.Properties;
    using QuareTix.PV.Main.ProgramConfiguration;
    using QuareTix.PV.Main.Serialization;
    using QuareTix.Common;

    public class SerializationManager
    {
        #region Member
        /// <summary>
        /// Null until the first SaveFile or OpenFile call. It is static, so the last folder
        /// survives across instances.
        /// </summary>
        private static String savefileDir = null;
        #endregion

        #region Eigenschaften
        public string ImportFilterPvsol
        {
            get { return Resources.RS_ProExpertDateien; }
        }

        public String ProjOrTempFilter
        {
            get
            {
                // Every "*.dv2" in the resource text is replaced by the product name; TempFilter
                // builds the same string.
                return Resources.RS_PVSOLDateiEndung.Replace(
                    "*.dv2",
                    ProgramInfo.ProductName);
            }
        }

        public String TempFilter
        {
            get
            {
                return Resources.RS_PVSOLDateiEndung.Replace(
                        "*.dv2",
                        ProgramInfo.ProductName);
            }
        }

        public string ProjFilter
        {
            get
            {
                return Resources.RS_PVSOLProjektDateiEndung.Replace(
                     "*.dv1",
                     ProgramInfo.ProductName);
            }
        }

        public static string OpenFileDir
        {
            get
            {
                return string.IsNullOrEmpty(savefileDir) ?
                    ConfigInfo.UserProjectsDir :
                    savefileDir;
            }
        }
        #endregion

        #region Methoden
        public string SaveFile(string filter)
        {
            if (string.IsNullOrEmpty(savefileDir))
            {
                savefileDir = ConfigInfo.UserProjectsDir;
            }

            String sucheNach = string.Empty;
            SaveFileDialog SaveFD = FileDialogFactory.GetSaveFileDialog(
                filter,
                Path.GetFileNameWithoutExtension(ModelClass.Instance.FileName));

            // A project without a file name gets its title, passed through AdjustPath, as the
            // proposed name instead.
            if (string.IsNullOrEmpty(ModelClass.Instance.FileName))
            {
                SaveFD.FileName = FileFunctions.AdjustPath(
                    ModelClass.Instance.ProjectData.Projekttitel.Value);
            }

            SaveFD.RestoreDirectory = true;

            if (SaveFD.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    sucheNach = SaveFD.FileName;
                    savefileDir = Path.GetDirectoryName(sucheNach);
                }
                catch (PathTooLongException)
                {
                    // A failure while taking the path shows a message and calls SaveFile again, so
                    // the dialog reopens. Each retry adds one level of recursion.
                    MessageBox.Show(Resources.RS_PfadZuLang);
                    return this.SaveFile(filter);
                }
                catch (Exception)
                {
                    MessageBox.Show(Resources.RSNochmalSpeichern);
                    return this.SaveFile(filter);
                }
            }

            return sucheNach;
        }

        public bool CanOpenFile(string fileName)
        {
            // Stops at the first failed check. A missing file shows a message, while an empty name
            // or a failed load test returns false with no message from this class.
            if (!this.CanOpen(fileName))
                return false;

            if (!TryLoad(fileName))
                return false;

            return true;
        }

        public bool CanOpen(string fileName)
        {
            if (fileName.IsEmpty())
            {
                return false;
            }

            if (!File.Exists(fileName))
            {
                MessageBox.Show(
                    string.Format(
                        Resources.RS_DateiNichtVorhanden,
                        fileName));
                return false;
            }

            return true;
        }

        private static bool TryLoad(string fileName)
        {
            if (!LoadFile.TestIfCanLoad(fileName))
            {
                return false;
            }

            return true;
        }

        public string OpenFile(string filter)
        {
            if (string.IsNullOrEmpty(savefileDir))
            {
                savefileDir = ConfigInfo.UserProjectsDir;
            }

            String suchenNach = string.Empty;
            OpenFileDialog OpenFD = FileDialogFactory.GetOpenFileDialog(filter);

            if (OpenFD.ShowDialog() == DialogResult.OK)
            {
                suchenNach = OpenFD.FileName;
                // Remembered so that OpenFileDir returns this folder afterwards.
                savefileDir = Path.GetDirectoryName(suchenNach);
            }

            return suchenNach;
        }

        public void SaveDb()
        {
            // Cuts whitespace followed by "v." and everything after it from the product name to
            // propose a file name; for example, "Tool v.2.0" becomes "Tool".
            string suggestedFileName = Regex.Replace(
                ProgramInfo.ProductName,
                @"\s+v\..+",
                string.Empty);

            string filter = Resources.RS_ProExpertDatenbanken + "|*.db";

            SaveFileDialog saveFD = FileDialogFactory.GetSaveFileDialog(
                filter,
                Path.GetFileNameWithoutExtension(suggestedFileName));
            if (saveFD.ShowDialog() == DialogResult.OK)
            {
                // Overwrites an existing target file because the third argument is true. Copy
                // errors are not caught here.
                File.Copy(
                    ConfigInfo.DbUserPath,
                    saveFD.FileName,
                    true);
            }
        }
        #endregion
    }
}
