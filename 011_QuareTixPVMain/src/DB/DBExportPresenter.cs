/*
 * Copies the configured database file into a target directory that defaults to My Documents, asks
 * the view before overwriting an existing file, and reports the outcome through the view. The view
 * must be assigned through the write-only property before ExportFile runs, because every path
 * through it calls the view.
 */
using System;
using System.Windows.Forms;
using System.IO;
using Infragistics.Win.UltraWinTree;

using QuareTix.PV.Contracts;
using QuareTix.Common;
using QuareTix.PV.ViewModels;
using System.ServiceModel;

namespace QuareTix.PV.Main.DB
{
    public class DBExportPresenter : IDBExportPresenter
    {
        IDBExportView mView;
        string mDirectory;

        public DBExportPresenter()
        {
            this.Directory = QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.MyDocumentsDir;
        }

        public string Directory
        {
            get { return mDirectory; }
            set { mDirectory = value; }
        }

        public IDBExportView IDBExportView
        {
            set { mView = value; }
        }

        public void ExportFile()
        {
            string savePath = Path.Combine(this.Directory, QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DbFile);
            string cabPath = QuareTix.PV.Main.ProgramConfiguration.ConfigInfo.DbUserPath;

            if (File.Exists(savePath))
            {
                // The view's answer comes back as a number and is cast to DialogResult, so the
                // view has to return values from that enumeration.
                DialogResult result = (DialogResult)mView.OverrideConfirmation(savePath);
                if (result != DialogResult.Cancel)
                {
                    // Any answer other than Cancel counts as consent to overwrite, and failures in
                    // this branch are not caught.
                    File.Copy(cabPath, savePath, true);
                }
                else
                {
                    return;
                }
            }
            else
            {
                try
                {
                    // Without the overwrite flag this copy throws if a file with that name exists
                    // by now; that failure goes to ShowError and ends the export.
                    File.Copy(cabPath, savePath);
                }
                catch (Exception)
                {
                    mView.ShowError();
                    return;
                }
            }
            // The success message is reached only after one of the two copies has finished.
            mView.ShowMessage(Properties.Resources.RS_Datei + " '" + savePath + "' " + Properties.Resources.RS_ErfolgreichErstellt);
        }
    }
}
