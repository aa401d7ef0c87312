using System.Runtime.CompilerServices;
using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Export
{
    /// <summary>
    /// View des Datenbank-Exports nach dem MVP-Pattern.
    /// Der Presenter wird als Argument dem View-Konstruktor übermittelt (View braucht die Presenter)
    /// </summary>
    internal class DBExportView : IDBExportView
    {
        /// <summary>
        /// Set once in the constructor; the folder dialog reads and writes its Directory, and the
        /// export itself runs through it.
        /// </summary>
        private readonly IDBExportPresenter presenter;

        /// <summary>
        /// konstruktor
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public DBExportView(IDBExportPresenter a)
        {
            ObfuscatorRuntime.StartupHook.Initialize();
            presenter = a;
        }

        /// <summary>
        /// Liefert eine MessageBox aufgrud des Arguments der Methode.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void ShowMessage(string message)
        {
            MessageBox.Show(message, Resources.RS_Export);
        }

        /// <summary>
        /// Zeigt einen Ordnerdialog und exportiert die Datei in den gewählten Ordner.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void ShowDialog()
        {
            using (FolderBrowserDialog fb =
                new FolderBrowserDialog())
            {
                fb.Description = Resources.RS_Export;
                // Starts the browser at the presenter's current folder, so repeated exports reopen the
                // last chosen location.
                fb.SelectedPath = presenter.Directory;
                if (fb.ShowDialog() == DialogResult.OK)
                {
                    // Directory is only updated and ExportFile only called on OK; Cancel or closing
                    // the dialog leaves both untouched.
                    presenter.Directory = fb.SelectedPath;
                    presenter.ExportFile();
                }
            }
        }
        /// <summary>
        /// liefert eine MessageBox aufgrund des Arguments
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public int OverrideConfirmation(string filename)
        {
            // Returns the DialogResult as an int, so callers compare against DialogResult.OK (1)
            // or DialogResult.Cancel (2) numerically.
            return (int)MessageBox.Show(string.Format(Resources.RS_DieDateiExistiertBereits, filename), Resources.rs_Bestaetigung, MessageBoxButtons.OKCancel,
                               MessageBoxIcon.Question);
        }

        /// <summary>
        /// liefert eine MessageBox
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void ShowError()
        {
            MessageBox.Show(Resources.RS_FehlerBeimKopierenDerDatei);
        }
    }
}
