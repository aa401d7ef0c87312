/*
 * Checks a web update service for new program releases, database updates and version notices, and
 * installs the ones the user accepts. A caller fills the configuration properties and calls
 * ReadWebFile, which tests connectivity and parses the status XML into an UpdateInfo. The caller
 * then passes that UpdateInfo to DoUpdate, which picks either a release install or a database
 * install. ReadWebFileDelphiKs stores the license text in a field that installNewDbPath later
 * shows, so the read must run before the install. Database downloads finish in
 * OnDatabaseDownloadCompleted, which reads the target path from a field set just before the
 * download starts; a finished release download starts the downloaded file and ends the process.
 */
#region using

using System;
using System.ComponentModel;
using System.Xml.Linq;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using QuareTix.PV.DB;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.UpdateService;
using QuareTix.Common.Forms;
using QuareTix.Common.Helper;
using Newtonsoft.Json;
using QuareTix.PV.Contracts;

#endregion

namespace QuareTix.PV.Main.Updater
{
    /// <summary>
    /// Implements IUpdater with WebClient downloads; modal dialogs block each install method until
    /// its asynchronous download ends or the user aborts.
    /// </summary>
    public class UpdaterWithWebClient : IUpdater, IDisposable
    {
        /// <summary>
        /// Local path of the database archive, set by installNewDbPath before the download starts
        /// and read by OnDatabaseDownloadCompleted when it finishes.
        /// </summary>
        private string databaseDownloadFile;
        /// <summary>
        /// License text taken from the status XML by ReadWebFileDelphiKs; it stays null until that
        /// method succeeds.
        /// </summary>
        private string licenseInfo;
        /// <summary>
        /// Log file in the user directory; it is readonly, so if the constructor's try block fails
        /// it stays null and every later log write silently does nothing.
        /// </summary>
        private readonly string strUpdateLogTextFile;

        #region Constructor

        public UpdaterWithWebClient()
        {
            // The desktop is only the default; installNewRelease replaces it with the folder the
            // user picks.
            DownloadFolderExe = Environment.GetFolderPath(Environment.SpecialFolder.Desktop);

            try
            {
                strUpdateLogTextFile = Path.Combine(ProgramConfiguration.ConfigInfo.UserDir, "update_log.txt");
                // Each new updater starts a fresh log. File.Delete does not throw for a missing
                // file, so the catch only covers real failures such as an unavailable config or a
                // locked file.
                File.Delete(strUpdateLogTextFile);
            }
            catch (Exception ex)
            {
            }
             


            // The first log line is the creation timestamp, which separates runs in the log.
            updateLog(DateTime.Now.ToString());
        }

        #endregion

        #region UpdateConfiguration

        public bool CanShowUpdateDBChanges { get; set; }

        /// <summary>
        /// Sent to the server as whole seconds since 1970 through ToUnixTime.
        /// </summary>
        public DateTime DatabaseDate { get; set; }

        public IAlsavexDataBase AlsavexDataBase { get; set; }
        public string SerialNummer { get; set; }

        public DateTime InstallationTime { get; set; }

        public string DatabaseVersion { get; set; }

        public string DownloadFolderExe { get; set; }

        public IFormDownloadProgress FormDownloadProgress { get; set; }

        public IFormUpdateDialog FormUpdateDialog { get; set; }

        /// <summary>
        /// Path to ini-file
        /// </summary>
        public string IniFile { get; set; }

        public bool IsDebugMode { get; set; }

        public bool IsStartUp { get; set; }

        public string Language { get; set; }

        public string ProgamURL_ID { get; set; }

        public string ProgramName { get; set; }

        public string ProgramVersion { get; set; }

        public string TempDir { get; set; }

        public int TimeOut { get; set; }

        public AlsavexUpdateEventHandler UpdateProgressEvent { get; set; }

        public string XMLStatusURL { get; set; }

        public IDBUpdateProgress iIDBUpdateProgress { get; set; }

        #endregion UpdateConfiguration
        #region Internal functions

        /// <summary>
        /// The checks short-circuit: the DNS lookup of the update host runs only when the HTTP
        /// probe fails, so either one succeeding counts as connected.
        /// </summary>
        public bool IsConnectedToInternet()
        {
            return  vErifyInternetConnectionBasedOnUrl() ||
                   vErifyingInternetConnectionTcp();
        }

        private bool vErifyInternetConnectionBasedOnUrl()
        {
            Uri url;
            try
            {
                // Opening the stream is enough to prove reachability; nothing is read from it, and
                // disposing it closes the connection.
                using (var wc = new ProxyfiedWebClient())
                {
                    string url2 = null;
                    url2 = @"http://www.meteoronorm.net"; url = new Uri(url2);
                    using (Stream data = wc.OpenRead(url))
                    {
                        updateLog("connected vErifyInternetConnectionBasedOnUrl");
                        return true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Both the exception text and its stack trace go to the log, and the failure
                // becomes false instead of propagating.
                updateLog(ex.ToString());
                updateLog(ex.StackTrace);
                return false;
            }
        }

        public string GetUpdateHost()
        {
            // Default host, used when no "--host" argument is given or when its value is missing.
            var strUpdateHost = "www.update-host.example";
            try
            {
                var allArgs = Environment.GetCommandLineArgs();
                // Only an exact "--host" argument counts, and the host is the argument after it.
                // If "--host" is the last argument, indexing past the end throws, and the catch
                // returns the default.
                var hostequalindex = Array.IndexOf(allArgs, "--host");
                if (hostequalindex > -1)
                    strUpdateHost = allArgs[hostequalindex + 1];
                return strUpdateHost;
            }
            catch (Exception ex)
            {
                return strUpdateHost;
            }
        }

        private bool vErifyingInternetConnectionTcp()
        {
            try
            {
                // The host the update request goes to (argument or host.xml), not the default one.
                var host = System.Net.Dns.GetHostEntry(new Uri(UpdateHost()).Host);
                updateLog("connected vErifyingInternetConnectionTcp");
                return true;
            }
            catch (Exception ex)
            {
                updateLog(ex.ToString());
                return false;
            }
        }

        public UpdateResult DoUpdate(UpdateInfo result)
        {
            // Checks run in a fixed order: release first, then database, then version notice. When
            // a release and a database are both new, only the release installs; a version notice
            // also goes through the release path.
            if (result.NewReleaseAvailable)
            {
                return installNewRelease(result);
            }

            if (result.NewDatabaseAvailable)
            {
                return installNewDbPath(result);
            }

            if (result.NewVersionAvailable)
            {
                return installNewRelease(result);
            }

            return UpdateResult.UD_CANCEL;
        }

        public void ImportFromDirectory(string db_dir)
        {
        }

        /// <summary>The update host: host.xml in the start folder, else the --host argument, else the default.</summary>
        private string UpdateHost()
        {
            // host.xml takes priority over the command line: the argument or default value is
            // computed first and then overwritten whenever the file exists.
            var strUpdateHost = GetUpdateHost();
            var updateHostFileName = Path.Combine(ProgramConfiguration.ConfigInfo.StartUpDir, "host.xml");
            if (File.Exists(updateHostFileName))
            {
                var root = XElement.Load(updateHostFileName);
                // Expects a root element with a data child holding a host child; a missing element
                // throws a NullReferenceException from this method.
                strUpdateHost = root.Element("data").Element("host").Value;
            }
            return strUpdateHost;
        }

        public UpdateInfo ReadWebFileDelphiKs()
        {
            var strUpdateHost = UpdateHost();

            // Starts as up to date and successful; the XML parse below overwrites the flags, and
            // any failure replaces the whole object.
            var result = new UpdateInfo {Success = true, Result = UpdateResult.UD_DATABASE_IS_UPTODATE, LicenseValidationCode = LicenseValidationCode.Success};
            // The host string is concatenated as is, so it must carry its own scheme for new Uri
            // to accept it. Parameter values are not escaped. For example, DatabaseDate at
            // 1970-01-02 00:00 sends database_date=86400.
            var xmlStatusUrl = strUpdateHost + "/updater80/update.ashx?id="
                               + ProgamURL_ID + "&"
                               + "version=" + ProgramVersion + "&"
                               + "database=" + DatabaseVersion + "&"
                               + "database_date=" + ToUnixTime(DatabaseDate) + "&"
                               + "language=" + Language;

            var xmlResourcePath = Path.Combine(TempDir, "updateOne.xml");
            using (WebClient wc = new ProxyfiedWebClient())
            {
                byte[] data = null;
                try
                {
                    data = null;
                    Uri url = new Uri(xmlStatusUrl);
                    data = wc.DownloadData(url);
                    // FileMode.Create overwrites a response left over from an earlier run.
                    using (FileStream fd = new FileStream(xmlResourcePath, FileMode.Create))
                    {
                        fd.Write(data, 0, data.Length);
                        fd.Close();
                    }
                }
                catch (Exception ex)
                {
                    //Wenn man keinen Zugang zum web server hat : Cant connect to the remote server
                    return new UpdateInfo{ Success = false, Result = UpdateResult.UD_NoInternetConnection};
                }
                try
                {
                    try
                    {
                        var updateElements = XDocument.Load(xmlResourcePath).Elements("update");
                        // Each First() throws if its element is missing, and the outer catch turns
                        // that into a no-connection result rather than an exception.
                        result.NewDatabaseAvailable = AktivVersioPruef(updateElements.Elements("database_update").First());
                        result.NewReleaseAvailable = AktivVersioPruef(updateElements.Elements("release_update").First());
                        result.ReleaseDownloadUrl = updateElements.Elements("update_url") .First().Value;
                        result.DatabaseDownloadUrl = updateElements.Elements("database_url") .First().Value;
                        result.NewVersionAvailable = AktivVersioPruef(updateElements.Elements("version").First());
                        if (!result.NewReleaseAvailable && !result.NewDatabaseAvailable && !result.NewVersionAvailable)
                        {
                            result.Result = UpdateResult.UD_DATABASE_IS_UPTODATE;
                        }
                        else
                        {
                            // A version notice overrides the install result. For example, release
                            // FALSE, database TRUE, version TRUE gives UD_INSTALL, which then
                            // becomes UD_DATABASE_IS_UPTODATE while NewDatabaseAvailable stays
                            // true.
                            result.Result = UpdateResult.UD_INSTALL;
                            if (result.NewVersionAvailable)
                            {
                                result.Result = UpdateResult.UD_DATABASE_IS_UPTODATE;
                            }
                        }
                        result.InfoUrl = updateElements.Elements("update_info").First().Value;
                        this.licenseInfo = updateElements.Elements("license_info").First().Value;
                    }
                    finally
                    {
                        // Debug mode keeps the downloaded XML in TempDir for inspection; otherwise
                        // it is removed whether parsing succeeded or not.
                        if (!IsDebugMode)
                            File.Delete(xmlResourcePath);
                    }
                }
                catch
                {
                    return new UpdateInfo{ Success = false, Result = UpdateResult.UD_NoInternetConnection};
                }
            }
            return result;
        }

        /// <summary>
        /// Every failure is swallowed so that logging can never interrupt an update.
        /// </summary>
        public void updateLog(string msg)
        {
            try
            {
                File.AppendAllText(strUpdateLogTextFile, msg + Environment.NewLine);
            }
            catch (Exception ex)
            {
            }
        }

        public UpdateInfo ReadWebFile()
        {
            updateLog("ReadWebFile--------1");
            // An unreachable server ends the check before the last-update date is stored.
            if (!IsConnectedToInternet())
            {
                updateLog("IsConnectedToInternet()");
                return new UpdateInfo{ Success = false, Result = UpdateResult.UD_NoInternetConnection};
            }
            if (IsStartUp)
            {
                // Only at startup, today's date is saved as the last update time, before the
                // server is even queried.
                ProgramConfiguration.IniObj.Instance.Update.LastUpdate = DateTime.Today;
                ProgramConfiguration.IniObj.Instance.Save();
            }
            return ReadWebFileDelphiKs();
        }

        #endregion Internal functions

        #region Private stuff

        public void Dispose()
        {
        }

        /// <summary>
        /// Setzt den Pfad für die herunterzuladende Datei (Korrekturpatch oder neue Programmversion)
        /// </summary>
        /// <returns>Dialog "ok" oder "cancel"</returns>
        private bool SetDownloadFolderExe()
        {
            // Suggests the Downloads folder under the user profile, falling back to the internet
            // cache folder when it does not exist.
            var strFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads");
            if (!Directory.Exists(strFolder))
            {
                strFolder = Environment.GetFolderPath(Environment.SpecialFolder.InternetCache);
            }
            var dlg = new FolderBrowserDialog();
            dlg.Description = Resources.RS_Speichern;
            dlg.SelectedPath = strFolder;
            // DownloadFolderExe changes only when the user confirms, so on cancel it keeps its
            // previous value.
            var id = dlg.ShowDialog() == DialogResult.OK;
            if (id)
            {
                DownloadFolderExe = dlg.SelectedPath;
            }

            return id;
        }


        private int ToUnixTime(DateTime date)
        {
            var epoch = new DateTime(1970, 1, 1);
            // Counts ticks from midnight of 1970-01-01 with no time-zone conversion.
            // Convert.ToInt32 rounds to the nearest second and throws OverflowException for values
            // outside the Int32 range.
            var ts = new TimeSpan(date.Ticks - epoch.Ticks);
            return Convert.ToInt32(ts.TotalSeconds);
        }

        private void OnDatabaseDownloadCompleted(object sender, AsyncCompletedEventArgs e)
        {
            // A failed download only shows the error message; the database is left untouched.
            if (e.Error != null)
            {
                MessageBox.Show(e.Error.Message);
            }
            else
            {
                if (this.FormDownloadProgress != null)
                {
                    this.FormDownloadProgress.Hide();
                    this.FormDownloadProgress.Close();
                }
                if (iIDBUpdateProgress != null)
                {
                    iIDBUpdateProgress._ShowDialog();
                }
                // Applies the downloaded file to the user database path; databaseDownloadFile must
                // still hold the path set by installNewDbPath.
                SqlCeUpdater updater = new SqlCeUpdater(databaseDownloadFile, ProgramConfiguration.ConfigInfo.DbUserPath, UpdateProgressEvent);
                updater.DoUpdate();
                if (iIDBUpdateProgress != null)
                {
                    iIDBUpdateProgress.UpdateTerminated();
                }
            }
        }

        private UpdateStatus CheckAlsavexStatus(string serialNumber, string profileHash)
        {
            updateLog("new at0Q87rcLOt");
            UpdateStatus result = new UpdateStatus();
            try
            {
                ProgramUpdateInfo updateInfo = new ProgramUpdateInfo
                {
                    DatabaseVersion = DatabaseVersion,
                    SerialNumber = serialNumber,
                    ProfileHash = profileHash,
                    ProgramVersion = ProgramVersion,
                    ProgramName = ProgamURL_ID,
                    DatabaseUnixDate = ToUnixTime(DatabaseDate),
                    Language = Language,
                };

                string payload = "json=" + JsonConvert.SerializeObject(updateInfo);
                var urlCheckAlsavexStatus = "http://www.update-host.example/updater80/checkAlsavexStatus2.ashx";
                using(var wc = new ProxyfiedWebClient())
                {
                    wc.Headers[HttpRequestHeader.ContentType] = "application/x-www-form-urlencoded";
                    string response = wc.UploadString(urlCheckAlsavexStatus, payload);
                    updateLog(response); 
                    result = JsonConvert.DeserializeObject<UpdateStatus>(response);
                    updateLog(result.ToString());
                }
                return result;
            }
            catch (Exception ex)
            {
                updateLog(ex.ToString());
                throw;
            }
        }

        /// <summary>
        /// parse boolean
        /// </summary>
        private bool AktivVersioPruef(XElement element)
        {
            // Only the exact uppercase text "TRUE" counts as true; "true", empty or any other
            // value gives false.
            var hr = (!(element.Value.Equals(string.Empty)) && element.Value.Equals("TRUE"));
            return hr;
        }

        private UpdateResult installNewDbPath(UpdateInfo info)
        {
            FormUpdateDialog.UpdateTypeMessage = Resources.RS_EsIstEineDatenbankMitEinerAktuellerenVersionVorhanden;
            // Shows the license text read by ReadWebFileDelphiKs, so that read must have run
            // first.
            FormUpdateDialog.UpdateInfo = licenseInfo;
            if (FormUpdateDialog.ShowDialog() == DialogResult.Cancel)
            {
                return UpdateResult.UD_CANCEL;
            }

            var urlParts = info.DatabaseDownloadUrl.Split('/');
            // Plain concatenation with no separator, so TempDir must end with one. For example,
            // ".../db/data.zip" is saved as TempDir + "data.zip".
            databaseDownloadFile = TempDir + urlParts.Last();
            using (WebClient wc = new ProxyfiedWebClient())
            {
                if (FormDownloadProgress == null)
                {
                    FormDownloadProgress = new FormDownloadProgress();
                }
                var progress = FormDownloadProgress;
                wc.DownloadProgressChanged += progress.DownloadProgressCallback;

                // The update itself runs in the completion handler, not after ShowDialog returns.
                wc.DownloadFileCompleted              += OnDatabaseDownloadCompleted;
                wc.DownloadFileAsync(new Uri (info.DatabaseDownloadUrl), databaseDownloadFile);
                // ShowDialog blocks here while the asynchronous download reports progress to the
                // form.
                var dialogResult = progress.ShowDialog();
                if (dialogResult == DialogResult.Abort)
                {
                    // An Abort from the dialog cancels the download and skips the database update.
                    wc.CancelAsync();
                    return UpdateResult.UD_CANCEL;
                }
                return UpdateResult.UD_DATABASE_IS_UPTODATE;
            }
        }

        private UpdateResult installNewRelease(UpdateInfo info)
        {

            
            if (FormUpdateDialog == null)
            {
                FormUpdateDialog = new FormUpdateDialog();
            }
            var form = this.FormUpdateDialog;
            
            form.UpdateTypeMessage = Resources.RS_EsIstEinNeuesKostenfreiesRelease;
            form.UpdateInfo = string.Empty;

            if (form.ShowDialog() == DialogResult.Cancel)
            {
                return UpdateResult.UD_CANCEL;
            }
            // The last URL segment becomes the file name, e.g. ".../setup.exe" gives "setup.exe".
            var urlParts = info.ReleaseDownloadUrl.Split('/');


            if (!this.SetDownloadFolderExe())
            {
                return UpdateResult.UD_CANCEL;
            }

            var release_name = urlParts.Last() ;


            var downloadExeFilePathname = Path.Combine(DownloadFolderExe, release_name);


            if (File.Exists(downloadExeFilePathname))
            {
                try
                {
                    // Removes an earlier copy so the download does not collide with it.
                    File.Delete(downloadExeFilePathname);
                }
                catch (Exception ex)
                {//cannot delete, so download into a new subfolder

                    // The GUID gives each retry a unique folder, so the original file name can be
                    // kept.
                    downloadExeFilePathname = Path.Combine(DownloadFolderExe, Guid.NewGuid().ToString());
                    Directory.CreateDirectory(downloadExeFilePathname);
                    downloadExeFilePathname = Path.Combine(downloadExeFilePathname, release_name);

                }
            }
  


            if (FormDownloadProgress == null)
            {
                FormDownloadProgress = new FormDownloadProgress();
            }
            using (WebClient wc = new ProxyfiedWebClient())
            {
                wc.DownloadProgressChanged += FormDownloadProgress.DownloadProgressCallback;
                wc.DownloadFileCompleted   += FormDownloadProgress.DownloadFileCompleted;
                
                wc.DownloadFileAsync(new Uri(info.ReleaseDownloadUrl), downloadExeFilePathname);
                // The dialog can end the install two ways: a Cancel result, or the form's
                // IsCanceled flag. Both cancel the download and return UD_ABORT.
                if (FormDownloadProgress.ShowDialog() == DialogResult.Cancel)
                {
                    wc.CancelAsync();
                    return UpdateResult.UD_ABORT;
                }
                if (FormDownloadProgress.IsCanceled)
                {
                    wc.CancelAsync();
                    return UpdateResult.UD_ABORT;
                }
                // A download that ended without writing the file also aborts, so the program is
                // not closed for nothing.
                if (!File.Exists(downloadExeFilePathname))
                {
                    return UpdateResult.UD_ABORT;
                }
                try
                {
                    var process = new System.Diagnostics.Process();
                    process.StartInfo.FileName = downloadExeFilePathname;
                    // WaitForInputIdle gives the installer time to show its window; any start
                    // failure is ignored, and the program still exits.
                    process.Start();
                    process.WaitForInputIdle();
                }
                catch
                {
                }
                // Ends the process with exit code 1 so the launched installer can replace the
                // program files.
                Environment.Exit(1);
                return UpdateResult.UD_DATABASE_IS_UPTODATE;
            }
        }
        #endregion
    }
}
