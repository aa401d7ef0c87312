/*
 * Wraps the file-open dialog and message boxes for a database import. ShowDialog builds an
 * open-file dialog from the stored filter and initial directory, and passes the chosen path to the
 * presenter for import only when the user confirms. Filter and InitialDirectory take effect only
 * if set before ShowDialog runs.
 */
#region using

using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Properties;

#endregion

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Summary description for DbImportView.
    /// </summary>
    public class DbImportView : IDBImportView
    {
        #region constructors and destructors

        public DbImportView(IDBImportPresenter iDbImportPresenter)
        {
            _iDbImportPresenter = iDbImportPresenter;
        }

        #endregion

        #region Implementation of iDBImportView

        public void ShowDialog()
        {
            OpenFileDialog fileDialog = FileDialogFactory.GetOpenFileDialog(_filter);
            fileDialog.InitialDirectory = _initialDirectory;
            // Cancelling or closing the dialog returns here, so the presenter is never touched and
            // no import runs.
            if (fileDialog.ShowDialog() != DialogResult.OK)
                return;

            // The path is assigned before ImportFile because the import works on the file name the
            // presenter holds.
            _iDbImportPresenter.FileName = fileDialog.FileName;
            _iDbImportPresenter.ImportFile();
        }

        public void ShowError(string errorMsg)
        {
            MessageBox.Show(errorMsg, Resources.RS_Fehler, MessageBoxButtons.OK, MessageBoxIcon.Error);
        }

        /// <summary>
        /// Works like ShowError but uses the information caption and icon.
        /// </summary>
        public void ShowMessage(string errorMsg)
        {
            MessageBox.Show(errorMsg, Resources.RS_Information, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Write-only; ShowDialog reads it each time it runs, so a later change applies to the next
        /// call.
        /// </summary>
        public string Filter
        {
            set
            {
                _filter = value;
            }
        }
        public string InitialDirectory
        {
            get
            {
                return _initialDirectory;
            }
            set
            {
                _initialDirectory = value;
            }
        }

        #endregion
        #region private Member

        // Präsentation vom DataBaseImport
        private readonly IDBImportPresenter _iDbImportPresenter;
        private string _filter;
        private string _initialDirectory;
        #endregion
    }
}
