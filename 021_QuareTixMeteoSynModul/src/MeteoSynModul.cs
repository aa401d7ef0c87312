/*
 * Runs a dialog for choosing a weather location. On load it shows a splash, prepares the database
 * on a worker thread, then restores the last country, location and tab. It switches to the list
 * view when the map server can't be reached. Views, models and services are resolved on demand
 * from a composition root built in the constructor. Domain events from the views carry selections,
 * help ids and messages back into the form, and updates to controls are posted to the UI thread.
 * OK writes the chosen location through the API, first building a weather file in the background
 * when the location has none; Cancel marks the selection false.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Runtime.InteropServices;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Threading;
using QuareTix.Common;
using log4net;
using System.Diagnostics;

namespace QuareTix.MeteoSynModul
{
	/// <summary>
	/// Windows Forms dialog, visible to COM, that also filters application messages so that one key
	/// message can open context help before any control handles it.
	/// </summary>
	[ComVisible(true)]
	public class MeteoSynModul : Form, IMessageFilter
	{
		#region fields

		/// <summary>
		/// Static and reassigned by every constructor call, so all instances share one logger.
		/// </summary>
		public static ILog Log;
		private readonly UserSettings _userSettings;
		private readonly bool _withInterpolation;
		/// <summary>
		/// Created once in the constructor; every view, model and service used below is resolved
		/// from it.
		/// </summary>
		private readonly Infrastructure.ICompositionRoot cr;
		private ICitiesModel _citiesModel;
		private ICountryModel _cm;
		private ConfigObj _configObj;
		private string _helpId;
		private ListPresenter _listPresenter;
		private Maintenance _maintenance;
		private MapPresenter _map;
		private IMeteoSynApi _meteoSynApi;
		/// <summary>
		/// Created with the form so that MeteoSynModul_Load can show it; CreateWMOFile replaces it
		/// with a new splash each time it runs.
		/// </summary>
		private SplashForm _splash = new SplashForm();
		private WbvImportPresenter _wbvImport;
		private WbvLocationModel _wbvLocationModel;
		private WebHelper _webHelper;

		private IContainer components;
		private Label SelectedWbv;
		private TabControl tabControl1;
		private TabPage tbMap;
		private TabPage tbImport;
		private GroupBox groupBox1;
		private TextBox MessageContainer;
		private GroupBox groupBox2;
		private Button btnCancel;
		private Button btnOK;
		private TabPage tbList;
		private Button btnHelp;
		private Button btnShowLogFile;
		private System.Windows.Forms.Timer timer1;

		#endregion fields

		#region construction

		public MeteoSynModul()
		{
			Log = LogManager.GetLogger(typeof(MeteoSynModul));
			// Only an unnamed thread gets a name, because setting Thread.Name a second time throws
			// InvalidOperationException.
			if (Thread.CurrentThread.Name == null)
			{
				Thread.CurrentThread.Name = "Main";
			}

			var dataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Northwind Solar\\MeteoSyn\\");
			var mndPath = Path.Combine(dataFolder, "mnd_data\\");

			this.cr = new Infrastructure.CrNinject(dataFolder, mndPath);

			// Must run before any Resolve call made in this class.
			this.cr.Initialize();

			SuspendLayout();

			log4net.Config.XmlConfigurator.Configure();
			Log.Info(Info.GetVersionString());
			_userSettings = new UserSettings();
			_withInterpolation = FeatureToggle.IsOn("interpolation");

			// Runs before InitializeComponent so that its resource manager loads the texts for the
			// chosen UI culture.
			SetGuiLanguage();

			InitializeComponent();
			RegisterEvents();
			GuiConfigurator.Instance.ConfigureControls(this);
			SelectedWbv.Font = new System.Drawing.Font("Tahoma", 12F, System.Drawing.FontStyle.Bold);
			// Paired with RemoveMessageFilter in Dispose; otherwise the application would keep
			// calling into a disposed form.
			Application.AddMessageFilter(this);

			ResumeLayout();
		}

		#endregion construction

		[DllImport("user32.dll", EntryPoint = "HideCaret")]
		private static extern long NativeHideCaret(IntPtr hwnd);

		/// <summary>
		/// Hides the text cursor of a control; only Windows has the call.
		/// </summary>
		public static long HideCaret(IntPtr hwnd)
		{
			// On any other platform nothing is called and 0 is returned.
			return Environment.OSVersion.Platform == PlatformID.Win32NT ? NativeHideCaret(hwnd) : 0;
		}

		#region public methods

		/// <summary>
		/// Returning true swallows the message; every other message passes on with false.
		/// </summary>
		public bool PreFilterMessage(ref Message m)
		{
			switch (m.Msg)
			{
				// This message and key code pair opens context help for the current _helpId.
				case 256:
					if ((int)m.WParam == 112)
					{
						ShowContextHelp();
						return true;
					}

					break;
			}
			return false;
		}

		public void SetSelectedCountry()
		{
			try
			{
				_cm = cr.Resolve<ICountryModel>();
				var countryIso = _meteoSynApi.GetSelectedCountry();
				if (string.IsNullOrEmpty(countryIso))
				{
					// Falls back to this country code when the API reports none.
					countryIso = "DEU";
				}

				_cm.SetSelectedCountryHolder(countryIso);
				// OK is enabled only after the country was set; on failure the log button is
				// offered instead.
				btnOK.Enabled = true;
			}
			catch (Exception ex)
			{
				Log.Error("setSelectedCountry failed", ex);
				Log.Error($"{ex}");
				BeginInvoke((MethodInvoker)delegate { this.MessageContainer.Text = (ex.Message); });
				btnShowLogFile.Visible = true;
				btnShowLogFile.Enabled = true;
			}
		}

		#endregion public methods

		#region private methods

		private void CancelClick(object sender, EventArgs e)
		{
			// Marks the selection false before saving and closing, so leaving by Cancel never
			// reports a confirmed selection.
			_meteoSynApi.SetLastSelectionFalse();
			CleanUp();
		}

		private void CleanUp()
		{
			_userSettings.Save();
			// The "noexit" toggle keeps the form open after the settings are saved.
			if (!FeatureToggle.IsOn("noexit"))
			{
				Close();
			}
		}

		/// <summary>
		/// The Progress is created here on the UI thread, so both ProgressChanged and the code
		/// after the await run on the UI thread, and the catch can touch controls directly.
		/// </summary>
		private async void CreateWMOFile(Location location)
		{
			this._splash = new SplashForm();
			this._splash.TopMost = true;
			this._splash.Show();
			var progress = new Progress<ProgressBarMessage>();
			progress.ProgressChanged += (s, e) =>
				{
					this._splash.ProgressChanged(e.Count, e.Text);
				};
			try
			{
				await CreateWbvForWmoAsync(location, progress);

				this.WmoCreated();
			}
			catch (Exception ex)
			{
				Log.Error("create weather file failed", ex);
				this._splash.Close();
				this.MessageContainer.Text = ex.Message;
				this.btnShowLogFile.Visible = true;
				this.btnShowLogFile.Enabled = true;
			}
		}

		private async Task CreateWbvForWmoAsync(Location location, IProgress<ProgressBarMessage> progress)
		{
			if (Thread.CurrentThread.Name == null)
			{
				Thread.CurrentThread.Name = "CreateWbvForWmo";
			}

			var wbvCreator = this.cr.Resolve<IWbvCreator>();

			// Fills in a default data source name when the location has none.
			if (string.IsNullOrEmpty(location.DSource))
			{
				location.DSource = "Meteonorm 7";
			}

			progress.Report(new ProgressBarMessage { Count = 10, Text = string.Empty });
			// CreateWbv runs on a pool thread so the UI stays responsive, and the file name it
			// returns becomes location.FileName.
			location.FileName = await System.Threading.Tasks.TaskEx.Run(() => wbvCreator.CreateWbv(location));
			progress.Report(new ProgressBarMessage { Count = 60, Text = string.Empty });

			// ReSharper disable PossibleNullReferenceException
			var wbvHeader = WbvHeaderReader.GetHeader(location.FileName);
			// ReSharper restore PossibleNullReferenceException
			var loc = WbvLocationMapper.WbvToLocation(wbvHeader);
			// The recording period comes from the header of the file just created; for example,
			// GStart 1991 and GEnd 2010 end up on the location.
			location.GStart = loc.GStart;
			location.GEnd = loc.GEnd;

			if (File.Exists(location.FileName))
			{
				this._wbvLocationModel = cr.Resolve<WbvLocationModel>();
				this._wbvLocationModel.UpdateLocation(location);
			}
		}

		private void EnableButtons()
		{
			btnCancel.Enabled = true;
			btnHelp.Enabled = true;
			btnShowLogFile.Enabled = true;
		}

		/// <summary>
		/// Contains no await, so it runs from start to end on the pool thread started in
		/// MeteoSynModul_Load; UI work therefore goes through BeginInvoke or the Progress.
		/// </summary>
		private async Task InitializeApplicationAsync(IProgress<RefreshDbProgress> progress)
		{
			if (Thread.CurrentThread.Name == null)
			{
				Thread.CurrentThread.Name = "Initialize";
			}

			this._maintenance = cr.Resolve<Maintenance>();
			this._configObj = cr.Resolve<ConfigObj>();
			// UI culture is per thread, so it is set here again so that resource texts reported
			// from this worker use the configured language.
			Thread.CurrentThread.CurrentUICulture = ConfigurationHelper.CurrentUILanguage;
			try
			{
				this._configObj.WithInterPolation = this._withInterpolation;
				if (!this._maintenance.IsOldInstallation())
				{
					Log.Debug("new installation, refresh database");
					var meteoPath = ConfigurationHelper.GetMeteoPath(this._configObj.IniKey);
					// A path shorter than five characters counts as missing; the message stays on
					// the splash for five seconds, blocking only this worker thread.
					if (meteoPath.Length < 5)
					{
						progress.Report(new RefreshDbProgress { Count = 80, Text = Properties.Resources.WbvImportPresenter_ImportWbv_Meteo_installation_is_missing__please_install });
						Thread.Sleep(5000);
					}
					else
					{
						progress.Report(new RefreshDbProgress { Count = 80, Text = Properties.Resources.MeteoSynModul_initializeApplication_Erstelle_Datenbank });
						var idx = 0;
						foreach (var _ in this._maintenance.RefillDatabase(meteoPath, progress))
						{
							// Count wraps every 100 items; for example, the 150th item reports 50,
							// so the bar cycles while the total is unknown.
							progress.Report(new RefreshDbProgress { Count = ++idx % 100, Text = Properties.Resources.MeteoSynModul_initializeApplication_Erstelle_Datenbank });
						}
					}
				}

				progress.Report(new RefreshDbProgress { Count = 90, Text = Properties.Resources.MeteoSynModul_initializeApplication_Datenbankerstellung_beendet });
				this._citiesModel = cr.Resolve<ICitiesModel>();
				// Stores the location the program starts with (the one chosen last, else Berlin; CitiesModel)
				// when there is one, so that leaving without OK hands the main program the location it had;
				// InitializeCompleted then marks the last selection false until the user confirms.
				var city = _citiesModel.SelectedLocationHolder;
				if (city.FileName != null)
				{
					_meteoSynApi = cr.Resolve<IMeteoSynApi>();
					_meteoSynApi.SetLastSelectionOk();
					_meteoSynApi.WriteSelectedLocation(city);
				}
			}
			catch (Exception ex)
			{
				Log.Error("init failed", ex);
				BeginInvoke((MethodInvoker)delegate
				{
					this._splash.Close();
					this.btnShowLogFile.Visible = true;
					this.btnShowLogFile.Enabled = true;
				});
			}
		}

		/// <summary>
		/// Runs on the UI thread once the worker ends, even after a failed start, so the splash is
		/// closed and the buttons are enabled in every case.
		/// </summary>
		private async void InitializeCompleted()
		{
			Log.Info("Initialized Completed");
			try
			{
				this._meteoSynApi = cr.Resolve<IMeteoSynApi>();
				this._webHelper = cr.Resolve<WebHelper>();
				this._citiesModel = cr.Resolve<ICitiesModel>();
				// Set to false first; it goes back to OK below only when a location is held.
				this._meteoSynApi.SetLastSelectionFalse();
				this.SetSelectedCountry();
				this._splash.Close();
				//The load of view is triggered by changed selected tab - but on startup it does not.
				//So we do it manually
				if (_userSettings.LastSelectedTab == "list")
				{
					tabControl1.SelectedTab = tbList;
					this.ShowListView();
				}
				else
				{
					tabControl1.SelectedTab = tbMap;
					this.ShowMapView();
				}

				this.tabControl1.Enabled = true;

				// This check guards SetSelectedWbvText, which dereferences the holder without
				// checking.
				if (_citiesModel.SelectedLocationHolder != null)
				{
					SetSelectedWbvText();
					_meteoSynApi.SetLastSelectionOk();
				}

				// When the map server is unreachable, the list tab replaces the map.
				var serverIsReachable = await this._webHelper.MapServerIsReachableAsync();
				var isReachable = serverIsReachable;
				if (!isReachable)
				{
					tabControl1.SelectedTab = tbList;
					this.ShowListView();
				}
			}
			catch (Exception ex)
			{
				Log.Error("init failed", ex);
				BeginInvoke((MethodInvoker)delegate { this._splash.Close(); });
				BeginInvoke((MethodInvoker)delegate
				{
					this.MessageContainer.Text = (ex.Message);
				});
			}

			// Sits outside the try, so the buttons are enabled after a failed start too.
			this.EnableButtons();

			//hide the carret
			HideCaret(this.MessageContainer.Handle);
		}

		private void MessageNotifier(string message)
		{
			// Notices may be raised off the UI thread, so the text update is posted with
			// BeginInvoke.
			BeginInvoke((MethodInvoker)delegate
			{
				// An empty notice clears the earlier messages; any other notice is added below them.
				MessageContainer.Text = (string.IsNullOrEmpty(message) ? string.Empty : MessageContainer.Text) + Environment.NewLine + message;
			});
		}

		private async void MeteoSynModul_Load(object sender, EventArgs e)
		{
			// A DomainMessage replaces the whole message text, while Notice and ErrorOccured
			// append to it through MessageNotifier.
			DomainEvents.Register<DomainMessage>(s => this.ShowMessage(s.Content));

			Maintenance.CopyMasterDBIfNecessary();

			if (!FeatureToggle.IsOn("nosplash"))
			{
				this._splash.TopMost = true;
				this._splash.Show();
			}

			var progress = new Progress<RefreshDbProgress>();

			progress.ProgressChanged += (s, m) => this._splash.ProgressChanged(m.Count, m.Text);

			// TaskEx.Run unwraps the task returned by the async method, so the await waits for
			// initialization to end; InitializeCompleted then continues on the UI thread.
			await System.Threading.Tasks.TaskEx.Run(() => this.InitializeApplicationAsync(progress));
			this.InitializeCompleted();
		}

		private void OK_Click(object sender, EventArgs e)
		{
			Log.Debug("exit");
			// A changed selection with an existing file is written and confirmed. A changed
			// selection without a file starts building it, and WmoCreated finishes the job. An
			// unchanged selection is confirmed only if its file exists.
			if (_citiesModel.SelectedLocationsIsChanged)
			{
				Log.Debug("selection changed");
				var location = _citiesModel.SelectedLocationHolder;

				if (!File.Exists(location.FileName))
				{
					Log.Debug("file not exist");
					// ReSharper disable LocalizableElement
					if (string.Empty != location.WmoId || location.WmoId.Equals("extra"))
					{
						this.CreateWMOFile(location);
					}
					// Returns without CleanUp, so the form stays open while the file is being
					// built.
					return;
				}
				Log.Debug("write selected location");
				_meteoSynApi.WriteSelectedLocation(location);
				_meteoSynApi.SetLastSelectionOk();
			}
			else
			{
				Log.Debug("selection not changed");
				if (_citiesModel.SelectedLocationHolder != null && File.Exists(_citiesModel.SelectedLocationHolder.FileName))
				{
					_meteoSynApi.SetLastSelectionOk();
				}
				else
				{
					_meteoSynApi.SetLastSelectionFalse();
				}
			}
			CleanUp();
		}

		/// <summary>
		/// Called once from the constructor, before the form loads.
		/// </summary>
		private void RegisterEvents()
		{
			DomainEvents.Register<LocationIsSelected>(s =>
				{
					SetSelectedLocation(s.Location);
				});
			DomainEvents.Register<ShowHelpId>(s => this.ShowContextHelp(s.Id));
			DomainEvents.Register<SetHelpId>(s => this.SetContextHelp(s.Id));
			DomainEvents.Register<ErrorOccured>(s =>
				{
					MessageNotifier(s.Message);
				});

			DomainEvents.Register<Notice>(s =>
				{
					this.MessageNotifier(s.Message);
				});
		}

		private void SetContextHelp(string id)
		{
			_helpId = id;
		}

		private void SetGuiLanguage()
		{
			Thread.CurrentThread.CurrentUICulture = ConfigurationHelper.GetGuiLanguage();
		}

		private void SetSelectedLocation(Location loc)
		{
			// The model is updated at once on the raising thread, and only the control updates are
			// posted. A null location clears the holder and leaves the text and OK button as they
			// were.
			_citiesModel.SelectedLocationHolder = loc;
			if (loc == null)
				return;
			this.BeginInvoke((MethodInvoker)SetSelectedWbvText);
		
			BeginInvoke((MethodInvoker)delegate
				{
					btnOK.Enabled = true;
				});
		}

		// ReSharper restore LocalizableElement

		private void SetSelectedWbvText()
		{
			// For example, a name of "Ort" with no WmoId, GStart 1995 and GEnd 2005 gives "Ort
			// 1995 - 2005"; with a WmoId, or with both years 0, only the name is shown.
			SelectedWbv.Text = _citiesModel.SelectedLocationHolder.Name;
			if (!String.IsNullOrEmpty(_citiesModel.SelectedLocationHolder.WmoId))
			{
				return;
			}

			if (_citiesModel.SelectedLocationHolder.GStart > 1900)
			{
				SelectedWbv.Text = string.Format("{0} {1}", SelectedWbv.Text,
					_citiesModel.SelectedLocationHolder.GStart);
			}
			if (_citiesModel.SelectedLocationHolder.GEnd > _citiesModel.SelectedLocationHolder.GStart)
			{
				SelectedWbv.Text = string.Format("{0} - {1}", SelectedWbv.Text, _citiesModel.SelectedLocationHolder.GEnd);
			}
		}

		private void ShowContextHelp()
		{
			ShowContextHelp(_helpId);
		}

		private void ShowContextHelp(string id)
		{
			var path = Path.GetDirectoryName(Application.ExecutablePath);
			// Uses the two-letter code of the current UI culture; for example, de-DE gives
			// help\MeteoSyn_de.chm next to the executable.
			var file = $@"help\MeteoSyn_{Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName}.chm";
			var helpFile = Path.Combine(path, file);

			// A fresh form with a created handle serves as the parent of the help window.
			Form c = new Form();
			c.CreateControl();
			Help.ShowHelp(c, helpFile, HelpNavigator.Topic, id);
		}

		private void ShowImportView()
		{
			this.MessageContainer.Text = string.Empty;
			// Each view sets its help topic id when shown, so later help requests open the topic
			// for that tab.
			_helpId = "4020";
			// Resolved anew each time, unlike the list and map presenters, which are kept after
			// their first Resolve.
			_wbvImport = cr.Resolve<WbvImportPresenter>();
			_wbvImport.AllowInterpolation(this._withInterpolation);
			_wbvImport.SetParent(tbImport);
			_wbvImport.ShowView();
		}

		private void ShowListView()
		{
			this.MessageContainer.Text = string.Empty;
			_helpId = "4010";
			if (_listPresenter == null)
			{
				_listPresenter = cr.Resolve<ListPresenter>();
			}

			_listPresenter.AllowInterpolation(this._withInterpolation);
			_listPresenter.SetParent(tbList);
			_listPresenter.ShowView();
		}

		private void ShowMapView()
		{
			this.MessageContainer.Text = string.Empty;
			_helpId = "4000";
			if (_map == null)
			{
				_map = cr.Resolve<MapPresenter>();
			}

			_map.AllowInterpolation(this._withInterpolation);
			Log.Debug("map setparent");
			_map.SetParent(tbMap);
			_map.ShowView();
		}

		private void ShowMessage(string message)
		{
			BeginInvoke((MethodInvoker)delegate
			{
				MessageContainer.Text = message;
			});
		}

		private void WmoCreated()
		{
			Log.Debug("write selected location");
			var citiesModel = cr.Resolve<ICitiesModel>();
			// Only a changed selection is written and closes the dialog; otherwise the method does
			// nothing.
			if (citiesModel.SelectedLocationsIsChanged)
			{
				var location = citiesModel.SelectedLocationHolder;
				_meteoSynApi.WriteSelectedLocation(location);
				_meteoSynApi.SetLastSelectionOk();
				_splash.Close();
				this.CleanUp();
			};
		}
		#endregion private methods

		private void btnHelp_Click(object sender, EventArgs e)
		{
			ShowContextHelp();
		}

		private void btnShowLogFile_Click(object sender, EventArgs e)
		{
			// Opens the logs subfolder of the same machine-wide data folder the constructor uses.
			string desktopFilePath = Path.Combine(
				Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData),
				"northwind solar\\meteosyn\\logs\\");
			FileHelper.StartExplorer(desktopFilePath);
		}

		private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The map and list choices are saved for InitializeCompleted to restore at the next
			// start; the import tab is never stored.
			if (tabControl1.SelectedTab == tbMap)
			{
				_userSettings.LastSelectedTab = "map";
				ShowMapView();
			}

			if (tabControl1.SelectedTab == tbImport)
			{
				ShowImportView();
			}

			if (tabControl1.SelectedTab == tbList)
			{
				_userSettings.LastSelectedTab = "list";
				ShowListView();
			}
		}

		private void tbImport_Click(object sender, EventArgs e)
		{
			this.ShowImportView();
		}

		private void tbList_Click(object sender, EventArgs e)
		{
			this.ShowListView();
		}

		private void timer1_Tick(object sender, EventArgs e)
		{
			// On each tick, shows the form while a fixed marker file exists.
			if (File.Exists(@"c:\temp\m.txt"))
			{
				this.Show();
			}
		}

		protected override void Dispose(bool disposing)
		{
			// Removes the filter added in the constructor before the components are disposed.
			Application.RemoveMessageFilter(this);
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Builds the controls, taking their texts and layout from the form's resources, and wires
		/// the handlers, including Load to MeteoSynModul_Load.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MeteoSynModul));
			this.SelectedWbv = new System.Windows.Forms.Label();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tbMap = new System.Windows.Forms.TabPage();
			this.tbList = new System.Windows.Forms.TabPage();
			this.tbImport = new System.Windows.Forms.TabPage();
			this.btnShowLogFile = new System.Windows.Forms.Button();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.MessageContainer = new System.Windows.Forms.TextBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.btnHelp = new System.Windows.Forms.Button();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.timer1 = new System.Windows.Forms.Timer(this.components);
			this.tabControl1.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.SuspendLayout();
			// 
			// SelectedWbv
			// 
			resources.ApplyResources(this.SelectedWbv, "SelectedWbv");
			this.SelectedWbv.ForeColor = System.Drawing.Color.Green;
			this.SelectedWbv.Name = "SelectedWbv";
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.Add(this.tbMap);
			this.tabControl1.Controls.Add(this.tbList);
			this.tabControl1.Controls.Add(this.tbImport);
			resources.ApplyResources(this.tabControl1, "tabControl1");
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
			// 
			// tbMap
			// 
			this.tbMap.BackColor = System.Drawing.SystemColors.Control;
			resources.ApplyResources(this.tbMap, "tbMap");
			this.tbMap.Name = "tbMap";
			// 
			// tbList
			// 
			resources.ApplyResources(this.tbList, "tbList");
			this.tbList.Name = "tbList";
			this.tbList.UseVisualStyleBackColor = true;
			this.tbList.Click += new System.EventHandler(this.tbList_Click);
			// 
			// tbImport
			// 
			this.tbImport.BackColor = System.Drawing.Color.Transparent;
			resources.ApplyResources(this.tbImport, "tbImport");
			this.tbImport.Name = "tbImport";
			this.tbImport.UseVisualStyleBackColor = true;
			this.tbImport.Click += new System.EventHandler(this.tbImport_Click);
			// 
			// btnShowLogFile
			// 
			this.btnShowLogFile.ForeColor = System.Drawing.Color.Black;
			resources.ApplyResources(this.btnShowLogFile, "btnShowLogFile");
			this.btnShowLogFile.Name = "btnShowLogFile";
			this.btnShowLogFile.UseVisualStyleBackColor = true;
			this.btnShowLogFile.Click += new System.EventHandler(this.btnShowLogFile_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.MessageContainer);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// MessageContainer
			// 
			this.MessageContainer.Cursor = System.Windows.Forms.Cursors.Default;
			resources.ApplyResources(this.MessageContainer, "MessageContainer");
			this.MessageContainer.Name = "MessageContainer";
			this.MessageContainer.ReadOnly = true;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.btnShowLogFile);
			this.groupBox2.Controls.Add(this.btnHelp);
			this.groupBox2.Controls.Add(this.SelectedWbv);
			this.groupBox2.Controls.Add(this.btnCancel);
			this.groupBox2.Controls.Add(this.btnOK);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// btnHelp
			// 
			resources.ApplyResources(this.btnHelp, "btnHelp");
			this.btnHelp.Name = "btnHelp";
			this.btnHelp.UseVisualStyleBackColor = true;
			this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.UseVisualStyleBackColor = true;
			this.btnCancel.Click += new System.EventHandler(this.CancelClick);
			// 
			// btnOK
			// 
			resources.ApplyResources(this.btnOK, "btnOK");
			this.btnOK.Name = "btnOK";
			this.btnOK.UseVisualStyleBackColor = true;
			this.btnOK.Click += new System.EventHandler(this.OK_Click);
			// 
			// timer1
			// 
			this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
			// 
			// MeteoSynModul
			// 
			this.AllowDrop = true;
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.tabControl1);
			this.ForeColor = System.Drawing.Color.Black;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "MeteoSynModul";
			this.Load += new System.EventHandler(this.MeteoSynModul_Load);
			this.tabControl1.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.ResumeLayout(false);
		}
	}
}
