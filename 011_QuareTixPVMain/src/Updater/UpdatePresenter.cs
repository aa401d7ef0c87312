/*
 * Drives the database and program update flow and turns its outcomes into messages sent through
 * the AlsavexEventHandler given to the constructor. IsAlreadyUptodate creates and configures an
 * UpdaterWithWebClient and queries the update server. UpdateReleaseAndDB reuses that same updater,
 * so IsAlreadyUptodate has to run first. UpdateDBFromConfigDir imports a database file directly.
 * The import and the updater both report progress through UpdateProgressEvent, which filters
 * entries by the constraint manager's manufacturer rules before adding them to the
 * IDBUpdateProgress dialog.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.UpdateService;

namespace QuareTix.PV.Main.Updater
{
    public class UpdatePresenter
    {
        private IConstraintManager _IConstraintManager;
        private bool _IsStartUp;
        private IAlsavexDataBase _ALSAVEXDataBase;
        private AlsavexEventHandler _ALSAVEX_EventHandler;
        private UpdaterWithWebClient _Updater;
        private IDBUpdateProgress _IDBUpdateProgress;
        private string _ProgramName;
        double _DBVersion;
        string _TempDir;
        /// <summary>
        /// This must be assigned before any import or update runs, because UpdateDBFromConfigDir
        /// and UpdateProgressEvent use it without a null check.
        /// </summary>
        public IDBUpdateProgress iDBUpdateProgress
        {
            get { return _IDBUpdateProgress; }
            set { _IDBUpdateProgress = value; }
        }

        /// <summary>
        /// Only stores the collaborators; ProgramName, DBVersion and TempDir are read later by
        /// IsAlreadyUptodate and CallEventWithUpdateInfo.
        /// </summary>
        public UpdatePresenter(AlsavexEventHandler alsavex_EventHandler, IAlsavexDataBase iALSAVEXDataBase, IConstraintManager iConstraintManager, bool isStartUp)
        {
            // When true, the up-to-date message is suppressed and the flag is also handed on to
            // the updater.
            _IsStartUp = isStartUp;
            _ALSAVEX_EventHandler = alsavex_EventHandler;
            _IConstraintManager = iConstraintManager;

           
            _ALSAVEXDataBase = iALSAVEXDataBase;

        }

        public string ProgramName
        {
            get { return _ProgramName; }
            set { _ProgramName = value; }
        }
 
        public double DBVersion
        {
            get { return _DBVersion; }
            set { _DBVersion = value; }
        }

        public string TempDir
        {
            get
            {
                return _TempDir;
            }
            set {
                _TempDir = value; 
            
            }
  
        }

        /// <summary>
        /// Progress entries arrive through UpdateProgressEvent while Import runs; UpdateTerminated
        /// is called after a successful import here and after a failed one in the catch.
        /// </summary>
        public void UpdateDBFromConfigDir(string configDatabaseName)
        {
            List<string> updateResults = new List<string>();
            try
            {
                _ALSAVEXDataBase.Import(configDatabaseName, false, UpdateProgressEvent, null);
            }
            catch (Exception ex)
            {
                // A failed import still ends the progress dialog, so that it can close, and its
                // message is then reported through the event handler.
                _IDBUpdateProgress.UpdateTerminated();
                _ALSAVEX_EventHandler(this, new AlsavexEventArgs(new List<string>(new string[] { ex.Message })));
                return;
            }
            _IDBUpdateProgress.UpdateTerminated();
        }

        /// <summary>
        /// Sends the program version, DBVersion as ToInvString text and the database's last update
        /// date to the server in ConfigInfo. Returns true only for UD_DATABASE_IS_UPTODATE; every
        /// other result, including no connection, returns false after CallEventWithUpdateInfo has
        /// handled it.
        /// </summary>
        public bool IsAlreadyUptodate()
        {
            // Each call replaces any earlier updater, and UpdateReleaseAndDB uses the one created
            // last.
            _Updater = new UpdaterWithWebClient();
            _Updater.XMLStatusURL = ConfigInfo.InterUpdateUrl;
            _Updater.ProgamURL_ID = ProgramInfo.ProgrammServerUpdateName;
            _Updater.ProgramVersion = ProgramInfo.ProgrammVersion;
            _Updater.DatabaseVersion = DBVersion.ToInvString();
            _Updater.DatabaseDate = _ALSAVEXDataBase.GetLastUpdateDate();
            _Updater.TempDir = TempDir;
            _Updater.IsStartUp = _IsStartUp;
            UpdateInfo info = _Updater.ReadWebFile();
            CallEventWithUpdateInfo(info);
            return info.Result == UpdateResult.UD_DATABASE_IS_UPTODATE;
        }


        /// <summary>
        /// Attaches the dialog, progress view, database and progress callback to the existing
        /// updater, reads the server file again and runs DoUpdate only when the license code is
        /// Success or ContractIsValidButEnds; for any other code, the ReadWebFile result is
        /// reported unchanged.
        /// </summary>
        public void UpdateReleaseAndDB()
        {
            FormUpdateDialog dlg = new FormUpdateDialog();
            // The dialog's help action opens the HelpIDs.InternetUpdate help topic.
            dlg.OnShowHelp = o => new ConfigController().ShowHelp(HelpIDs.InternetUpdate);
            _Updater.FormUpdateDialog = dlg;
            _Updater.iIDBUpdateProgress = iDBUpdateProgress;
            _Updater.AlsavexDataBase = _ALSAVEXDataBase;
            _Updater.UpdateProgressEvent = UpdateProgressEvent;
            UpdateInfo info = _Updater.ReadWebFile();

            if (info.LicenseValidationCode == LicenseValidationCode.Success ||
                info.LicenseValidationCode == LicenseValidationCode.ContractIsValidButEnds)
            {
                info.Result = _Updater.DoUpdate(info);
            }

            CallEventWithUpdateInfo(info);
        }


        /// <summary>
        /// The checks run in a fixed order, and the first match ends the method. No connection
        /// gives two resource messages, and a failed result gives its own message. Cancel or abort
        /// stays silent, and an ending contract gives its message. An up-to-date result outside
        /// start-up gives a message with ProgramName in place of "&lt;product&gt;". Any other
        /// result raises no event.
        /// </summary>
        void CallEventWithUpdateInfo(UpdateInfo info)
        {
            if (info.Result == UpdateResult.UD_NoInternetConnection)
            {
                List<string> message = new List<string>();
                message.Add(Resources.RS_KeineVerbindungZumInternetVorhanden + @".");
                message.Add(Resources.RS_ProgrammDatenbankUpdateNichtMoeglich);
                _ALSAVEX_EventHandler(this, new AlsavexEventArgs(message));
                return;
            }

            if (!info.Success)
            {
                _ALSAVEX_EventHandler(this, new AlsavexEventArgs(new List<string>(new string[] { info.Message })));
                return;
            }

            if (info.Result == UpdateResult.UD_CANCEL || info.Result == UpdateResult.UD_ABORT)
            {
                return;
            }

            // Reached only for successful results, so an ending contract is reported instead of
            // the up-to-date message.
            if (info.LicenseValidationCode == LicenseValidationCode.ContractIsValidButEnds)
            {
                _ALSAVEX_EventHandler(this, new AlsavexEventArgs(new List<string>(new string[] { info.Message })));
                return;
            }
            // On start-up, an up-to-date result stays silent.
            if (info.Result == UpdateResult.UD_DATABASE_IS_UPTODATE && info.Result != UpdateResult.UD_INSTALL && !_IsStartUp)
            {

                List<string> message = new List<string>();

                string updateResultMessage = Resources.RS_DieInstallierteVersionVonPVSOLUndDieDatenbankSindAufDemAktuellenStand.Replace(
                    "<product>", ProgramName);
                message.Add(updateResultMessage);
                _ALSAVEX_EventHandler(this, new AlsavexEventArgs(message));
                return;
            }
        }

     
        /// <summary>
        /// Shows the progress dialog on the first event, then adds the event's messages unless a
        /// constraint item exists for the product type and rejects the manufacturer. Product types
        /// without an item are never filtered.
        /// </summary>
        private void UpdateProgressEvent(object sender, AlsavexUpdateEventArgs e)
        {
            if (!iDBUpdateProgress.IsDialogVisible) iDBUpdateProgress._ShowDialog();

            IConstraintManagerItem item = _IConstraintManager.GetItem(e.ProductTypeID);

            if (item != null)
            {
                // A manufacturer passes if it is on the allowed list, or if the allowed list is
                // empty; the forbidden list is checked afterwards in either case.
                bool isCompanyAllowed = item.AllowedCompanyList.Exists(delegate(Guid g) { return g.Equals(e.CompanyID); }) ||
                    (item.AllowedCompanyList.Count == 0);

                if (!isCompanyAllowed)
                {
                    // A skipped event still pumps the Windows message queue, so the dialog keeps
                    // processing input while entries are dropped.
                    Application.DoEvents();
                    return;
                }

                if (item.ForbiddenCompanyList.Exists(delegate(Guid g) { return g.Equals(e.CompanyID); }))
                {
                    Application.DoEvents();
                    return;
                }
            }

            iDBUpdateProgress.AddUpdateInfos(e.Messages);
        }

 
    }
}
