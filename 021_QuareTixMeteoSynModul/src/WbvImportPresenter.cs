/*
 * Presenter behind the WinForms climate-data import view. It lets the user pick a file through an
 * importer's extension filter. The importer's Convert runs on a background task while a splash
 * form shows messages, including those arriving as SplashMessage domain events. It can also
 * rebuild the location database from the meteo folder, with Progress<RefreshDbProgress> reports
 * forwarded to the view. Choosing a new WBV folder saves it and starts that rebuild. The
 * constructor wires the view, the HideViewsMessage bus and the domain event handler, so it must
 * run before any other member is used.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.Composition;
using System.Diagnostics;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class WbvImportPresenter : IPresenter
    {
        public static ILog Log = LogManager.GetLogger(typeof(WbvImportPresenter));
        private readonly ConfigObj _configObj;
        readonly IImportManager[] _importers;
        private readonly UserSettings _settings;
        private readonly SplashForm _splash = new SplashForm();
        private readonly WbvImportView _view;
        private readonly WbvLocationModel _wbvLocationModel;
        /// <summary>
        /// The Export attribute offers this field's value to MEF composition as the
        /// ILocationImporter export; the constructor assigns it.
        /// </summary>
        [Export(typeof (ILocationImporter))]
        private ILocationImporter _importer;

        public WbvImportPresenter(WbvLocationModel wbvLocationModel, WbvImportView view, ConfigObj configObj,
                                  UserSettings userSettings, IImportManager[] importers, ILocationImporter importer)
        {
            _settings = userSettings;
            _importers = importers;
            _configObj = configObj;
            _view = view;
            _wbvLocationModel = wbvLocationModel;
            _view.AttachPresenter(this);
            _importer = importer;
            // Sorts in place, so the caller's array is reordered too. The filter string and the
            // provider list in ImportFile are built in this same order, which the FilterIndex
            // lookup depends on.
            Array.Sort(_importers, (x, y) => x.DisplayText.CompareTo(y.DisplayText));
            MessageBus<HideViewsMessage>.Instance.MessageReceiver += HideView;
            string meteoPath = ConfigurationHelper.GetMeteoPath(_configObj.IniKey);
            // An empty meteo path only shows a message here; construction still completes.
            if (0 == meteoPath.Length)
            {
                 MessageBox.Show(Properties.Resources.MeteoSynModul_initializeApplication_Es_sind_keine_Klimadaten_installiert_);
            }
            _view.ShowWbvPath(configObj.GetWbvPath());
            

            DomainEvents.Register<SplashMessage>(s=>MessageNotifier(s.Message));
        }


        public void AllowInterpolation(bool withInterpolation)
        {
            _view.ShowMeteoSyn(withInterpolation);
        }

        public void HideView(Object s, EventArgs e)
        {
            _view.Hide();
        }

        public void ImportFile()
        {
            string filter = string.Empty;
            var provider = new List<IImportManager>();
            foreach (IImportManager importer in _importers)
            {
                // Example: filters "A|*.a" and "B|*.b" give "A|*.a|B|*.b|", and the Trim below
                // removes the trailing pipe. With no importers the filter stays empty.
                filter = filter+ importer.ExtensionFilter + '|';
                provider.Add(importer);
            }
            filter = filter.Trim('|');

            using (var openFileDlg = new OpenFileDialog { Filter = filter })
            {
                if (openFileDlg.ShowDialog() == DialogResult.OK)
                {
                    // FilterIndex is 1-based, hence the minus one. The mapping holds only when
                    // each ExtensionFilter is exactly one description|pattern pair.
                    IImportManager importer = provider[openFileDlg.FilterIndex - 1];
                    ImportSelectedFile(importer, openFileDlg.FileName);
                }
            }
        }

        public void ImportFile(object selectedItem)
        {
            if (selectedItem == null)
                return;

            // The selected item must be an IImportManager, otherwise this cast throws
            // InvalidCastException.
            var importer = (IImportManager) selectedItem;
            using (var openFileDlg = new OpenFileDialog { Filter = importer.ExtensionFilter })
            {
                if (openFileDlg.ShowDialog() == DialogResult.OK)
                {
                    ImportSelectedFile(importer, openFileDlg.FileName);
                }
            }
        }

        private async void ImportSelectedFile(IImportManager selectedImporter, string file)
        {
            Log.Info(selectedImporter.ExtensionFilter);
            Log.Info(file);
            // The splash is skipped when the "nosplash" toggle is on. Sending empty content first
            // clears any message left from the previous run.
            if (!FeatureToggle.IsOn("nosplash"))
            {
                _splash.TopMost = true;
                _splash.ProgressChanged(new ProgressMessage { Content = string.Empty});
                _splash.Show();
            }
            // Import failures come back as message text, so this await does not throw for them.
            string message = await ImportClimateDataAsync(selectedImporter, file);
            var msg = new ProgressMessage { Content = message };
            _splash.ProgressChanged(msg);
            var o = new CountryIsUpdated {CountryCode = "DEU"};
            DomainEvents.Raise(o);
            // Blocks the current thread for two seconds so the final message stays readable before
            // the splash is hidden.
            Thread.Sleep(2000);
            _splash.Hide();
        }


        private async Task<string> ImportClimateDataAsync(IImportManager importer, string file)
        {
            Log.Debug("chosen importer :" + importer);
            // The name is set only when the thread has none, because Thread.Name can be assigned
            // just once; a second assignment throws.
            if (Thread.CurrentThread.Name == null)
                Thread.CurrentThread.Name = "ImportClimateDataInBackground";

            try
            {
                // A failure to apply the configured UI language is only logged, and the import
                // proceeds with the existing culture.
                Thread.CurrentThread.CurrentCulture = ConfigurationHelper.CurrentUILanguage;
                Thread.CurrentThread.CurrentUICulture = ConfigurationHelper.CurrentUILanguage;
            }
            catch (Exception e)
            {
                Log.Info(e.Message);
            }

            try
            {
                // Convert runs on the thread pool. Message is read only after it completes, and
                // any exception is turned into its full ToString text for the splash.
                await TaskEx.Run(() => importer.Convert(file));
                return importer.Message;
            }
            catch (Exception ex)
            {
                return ex.ToString();
            }
        }

        public void OpenMeteonormLink()
        {
            // The path segment is the two-letter name of the current thread's UI culture.
            FileHelper.StartExplorer("http://www.meteonorm.com/" + Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName + "/");
        }

        public async void ReCreateDatabase()
        {
            string meteoFolder = ConfigurationHelper.GetMeteoPath(_configObj.IniKey);
            // Unlike the constructor, an empty path stops the rebuild here.
            if (0 == meteoFolder.Length)
            {
                MessageBox.Show(Properties.Resources.MeteoSynModul_initializeApplication_Es_sind_keine_Klimadaten_installiert_);
                return;
            }
            // Progress<T> captures the synchronization context current at construction, so
            // ProgressChanged, and with it the view update, is raised on that context.
            var progress = new Progress<RefreshDbProgress>();
            progress.ProgressChanged += ProgressOnProgressChanged;
            await ImportWbvInBackgroundAsnc(progress);

            // Raised only after the rebuild completes, followed by telling the view the import is
            // finished.
            var o = new CountryIsUpdated { CountryCode = String.Empty};
            DomainEvents.Raise(o);
            _view.ImportFinished();
        }

        private void ProgressOnProgressChanged(object sender, RefreshDbProgress e)
        {
            _view.ReportProgress(e.Count, e.Text);
        }

        private async Task<string> ImportWbvInBackgroundAsnc(Progress<RefreshDbProgress> progress)
        {
            if (Thread.CurrentThread.Name == null)
                Thread.CurrentThread.Name = "ImportWbvInBackground";
             // The meteo path is read again here rather than taken from the caller. The returned
             // "task" string is a constant that the caller ignores.
             string meteoFolder = ConfigurationHelper.GetMeteoPath(_configObj.IniKey);  
            await TaskEx.Run(() => _wbvLocationModel.ReCreateDatabaseAsync(meteoFolder, progress));
            return "task";
        }

        public void SetParent(TabPage parent)
        {
            _view.Parent = parent;
            
        }

        public void SetWbvPath()
        {
            using (var folderDlg = new FolderBrowserDialog())
            {
                folderDlg.SelectedPath = _configObj.GetWbvPath();
                folderDlg.Description = Properties.Resources.Ordner_auswählen;

                if (folderDlg.ShowDialog() == DialogResult.OK)
                {
                    _configObj.SetWbvPath(folderDlg.SelectedPath);
                    _view.ShowWbvPath(_configObj.GetWbvPath());
                    // ReCreateDatabase is async void, so SetWbvPath returns before the rebuild
                    // finishes.
                    ReCreateDatabase();
                }
            }
        }
        

        public void ShowView()
        {
            string version = string.Format(Properties.Resources.WbvImportPresenter_WbvImportPresenter_Version, Info.GetVersionString());
            _view.SetVersionString(version);
            _view.Show();
        }

        private void MessageNotifier(string message)
        {
            _splash.ShowMessage(message);
        }


        public void ImportWbv(string[] wbv)
        {
            // This reads GetMeteoUserPath, not GetMeteoPath. An empty result only shows the
            // message; the loop still runs and passes the empty folder to each ImportWbv call.
            string meteoFolder = ConfigurationHelper.GetMeteoUserPath(_configObj.IniKey);
            if (0 == meteoFolder.Length)
            {
                MessageBox.Show(Properties.Resources.MeteoSynModul_initializeApplication_Es_sind_keine_Klimadaten_installiert_);
            }
            foreach (var file in wbv)
            {
                // Files are imported one at a time, synchronously, in array order.
                _wbvLocationModel.ImportWbv(file, meteoFolder);
            }
        }
    }
}
