/*
 * Builds preconfigured open and save dialogs for the application. A static flag shared by both
 * kinds means only the first dialog created starts in the user projects folder. Every later dialog
 * restores the previously used directory. Open dialogs also refuse a chosen file whose extension
 * does not appear in their filter.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI {
    public class FileDialogFactory {
        /// <summary>
        /// Cleared by the first call to either GetOpenFileDialog or GetSaveFileDialog and never set
        /// again, so the projects-folder start happens once per process.
        /// </summary>
        private static bool is_first_call = true;

        public static OpenFileDialog GetOpenFileDialog(string filter) {
            var result = is_first_call ?
                new OpenFileDialog {InitialDirectory = ConfigInfo.UserProjectsDir} :
                new OpenFileDialog {RestoreDirectory = true};

            result.Filter = filter;
            result.DereferenceLinks = true;
            result.FileOk += new System. ComponentModel.CancelEventHandler(result_FileOk);
            is_first_call = false;
            return result;
        }

        private static void result_FileOk(object sender, CancelEventArgs e) {
            OpenFileDialog open_dialog = sender as OpenFileDialog;
            string file_name = open_dialog.FileName;
            var extension = Path.GetExtension(file_name);
            // The extension is searched anywhere in the filter text, ignoring case. With filter
            // "CSV|*.csv", "data.CSV" passes, while "data.txt" cancels the OK and shows a message.
            // A name without an extension gives "", which IndexOf finds at 0, so that name passes.
            if (open_dialog.Filter.IndexOf(extension, StringComparison.OrdinalIgnoreCase) < 0) {
                e.Cancel = true;
                MessageBox.Show(Resources.RS_DieDateiKannNichtInDieserProgammversionGeladenWerden);
            }
        }

        /// <summary>
        /// Same dialog as the one-argument overload, with the file name field prefilled.
        /// </summary>
        public static OpenFileDialog GetOpenFileDialog(string filter, string fileName) {
            var result = GetOpenFileDialog(filter);
            result.FileName = fileName;
            return result;
        }

        public static SaveFileDialog GetSaveFileDialog(string filter) {
            var result = is_first_call ?
                new SaveFileDialog {InitialDirectory = ConfigInfo.UserProjectsDir} :
                new SaveFileDialog {RestoreDirectory = true};

            result.Filter = filter;
            is_first_call = false;
            return result;
        }

        public static SaveFileDialog GetSaveFileDialog(string filter, string fileName) {
            var result = GetSaveFileDialog(filter);
            result.FileName = fileName;
            return result;
        }
    }
}
