/*
 * Runs the main application window. The constructor builds the menus and panels and restores
 * window and panel sizes from the ini configuration. It then hides tagged menu items through the
 * feature settings, builds the language menu and inserts menu entries from an extension assembly
 * through MEF composition. Menu clicks go to the MainPresenter, to PVDBViewLoader for the database
 * editors, or to web and settings dialogs, while LoadPage and UnLoadPage swap pages in the content
 * panel. On closing, PrepareSaveIni copies the geometry into the ini object before the presenter's
 * save prompt may cancel, and the ini is written only when closing goes ahead.
 */
#region Using Directives

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.Composition;
using System.ComponentModel.Composition.Hosting;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Extensions.Contracts;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.WorkflowManager;

#endregion

namespace QuareTix.PV.Main.GUI
{
    public class FormMain : Form, IMainView
    {
        #region Constants

        /// <summary>
        /// Fraction of the window height that caps the message panel, used in MainForm_SizeChanged
        /// and ConfigureFormMain; a window 701 pixels high gives Ceiling(701 * 0.4) =
        /// Ceiling(280.4) = 281 pixels.
        /// </summary>
        private const float HeightOfMessages = 0.4f;
// Prozentualer Teil der Fensterhöhe der Meldungsleiste

        private const float WidthOfProjectStatus = 0.3f; // Maximale Breite des Status

        // Dateiendungen, die per Drag & Drop angenommen werden
        private const string ProjectFileExtension = ".project";
        /// <summary>
        /// These constants are compared with string.Equals, which is ordinal and case-sensitive, so
        /// a file ending in ".PROJECT" is not accepted by the drag handlers.
        /// </summary>
        private const string TemplateFileExtension = ".template";
        private const string ImportFileExtension = ".import";

        // Ziel des (ausgeblendeten) Menüpunkts für das Jahresenergiediagramm
        private const string YearlyEnergyChartTarget = "YearlyEnergyChart";

        #endregion

        #region Private Fields

        /// <summary>
        /// Registered with components in InitializeComponent, so Dispose releases it together with
        /// the other components.
        /// </summary>
        private BindingSource bindingSource;

        /// <summary>
        /// Container for the form's non-control components; Dispose releases it only when disposing
        /// is true.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Built once in SetLanguageMenueItems from the feature settings and the ini object; it
        /// supplies the visible languages and the chosen language tag that CheckLanguageMenueItem
        /// compares against.
        /// </summary>
        private LanguageList languageList;

        private TableLayoutPanel tableLayoutPanelMain;
        /// <summary>
        /// Parent of the content panel, the message panel and the project status panel with their
        /// two splitters, as added in InitializeComponent.
        /// </summary>
        private Panel panelMain;
        /// <summary>
        /// Receives the pages; LoadPage keeps earlier pages as hidden children, and UnLoadPage
        /// removes all of them.
        /// </summary>
        private Panel fillPanelNavigationContent;
        private Splitter splitterMeldungen;
        private Splitter splitterProjektstatus;
        /// <summary>
        /// Its direct items are the five top menus; the tag lookups, visibility walks and drop-down
        /// colour handlers all start from its Items.
        /// </summary>
        private MenuStrip MenueStrip;

        /// <summary>
        /// These items are placed into their menus in InitializeComponent; several get a Tag in the
        /// constructor, which SetPolicyAndExtenders and FindMenuItemById use as the key.
        /// </summary>
        private ToolStripMenuItem dateiToolStripMenuItem;
        private ToolStripMenuItem neuToolStripMenuItem;
        private ToolStripMenuItem neuMitVorlageToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem oeffnenToolStripMenuItem;
        private ToolStripMenuItem vorlageOeffnenToolStripMenuItem;
        private ToolStripMenuItem importPvsolToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem speichernToolStripMenuItem;
        private ToolStripMenuItem speichernUnterToolStripMenuItem;
        private ToolStripMenuItem vorlageSpeichernToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripMenuItem beendenToolStripMenuItem;

        private ToolStripMenuItem datenbankToolStripMenuItem;
        private ToolStripMenuItem favoritenToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripMenuItem batterieToolStripMenuItem;
        private ToolStripMenuItem umRichterToolStripMenuItem;
        private ToolStripMenuItem bezugstarifeToolStripMenuItem;
        private ToolStripMenuItem ladereglerToolStripMenuItem;
        private ToolStripMenuItem generatorToolStripMenuItem;
        private ToolStripMenuItem lastgangToolStripMenuItem;
        private ToolStripMenuItem einzelmodulToolStripMenuItem;
        private ToolStripMenuItem wechselrichterToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator5;
        private ToolStripMenuItem datenbankExportierenToolStripMenuItem1;
        private ToolStripMenuItem datenbankImportierenToolStripMenuItem1;

        private ToolStripMenuItem einstellungenToolStripMenuItem;
        private ToolStripMenuItem benutzerdatenToolStripMenuItem;
        private ToolStripMenuItem programmEinstellungenToolStripMenuItem;
        private ToolStripMenuItem regionaleEinstellungenToolStripMenuItem;
        private ToolStripMenuItem resetToolStripMenuItem;

        private ToolStripMenuItem languageToolStripMenuItem;

        private ToolStripMenuItem hilfeMenueToolStripMenuItem;
        private ToolStripMenuItem hilfeToolStripMenuItem;
        private ToolStripMenuItem handbuchToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator6;
        private ToolStripMenuItem updateToolStripMenuItem;
        private ToolStripMenuItem webseiteToolStripMenuItem;
        private ToolStripMenuItem bestellenToolStripMenuItem;
        private ToolStripMenuItem bestellSeiteToolStripMenuItem;
        private ToolStripMenuItem bestellscheineToolStripMenuItem;
        private ToolStripMenuItem herstellerSeiteToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator7;
        private ToolStripMenuItem lizenzmanagerToolStripMenuItem;
        private ToolStripMenuItem ueberToolStripMenuItem;
        /// <summary>
        /// Hidden at the end of the constructor; it has no Tag, so the tag-based visibility walks
        /// do not change its Visible value.
        /// </summary>
        private ToolStripMenuItem YearlyEnergyChartToolStripMenuItem;

        #endregion

        #region Public Fields

        /// <summary>
        /// Project status panel; its width comes from and goes back to the ini value BreiteStatus
        /// and is capped at WidthOfProjectStatus of the window width.
        /// </summary>
        public Panel Pa_Projektstatus;
        public Panel PnNavigation;
        /// <summary>
        /// Message panel; SetMeldungenHeight sizes it from the rows of a UcErrorBar child, and its
        /// height is stored as HoeheMeldungen on closing.
        /// </summary>
        public Panel PanelMeldungen;

        /// <summary>
        /// Created first in the constructor, before InitializeComponent, with this form passed as
        /// its view.
        /// </summary>
        public MainPresenter Presenter;

        /// <summary>
        /// Assigned at the end of the constructor. Reading Handle there creates the window handle
        /// if it does not exist yet, and within this form StaticWindowState is assigned only at
        /// that point.
        /// </summary>
        public static IntPtr StaticHandle3D;
        public static MainPresenter StaticPresenter;
        public static FormWindowState StaticWindowState;

        #endregion

        #region Implementation

        #region Auto-properties

        public IConstraintManager ConstraintManager { get; set; }

        /// <summary>
        /// The page last shown by LoadPage; UpdateRegistrationPage and the help handler read its
        /// Name and Tag, so it has to be set before they run.
        /// </summary>
        public Control M_CurrentView { get; set; }

        /// <summary>
        /// Handed to Presenter.ResetPagesForTranslation when the language changes.
        /// </summary>
        public IUpdateStatus StatusObserver { get; set; }

        #endregion

        #region Contracts and extenders

        #region Properties

        /// <summary>
        /// Filled by MEF in LoadExtenders through ComposeParts; each extender gives the Tag of an
        /// existing menu item after which its own entry is inserted.
        /// </summary>
        [ImportMany]
        private IEnumerable<IMenueExtender> MenueExtenders { get; set; }

        #endregion

        #endregion

        #region Constructors

        /// <summary>
        ///     Initializes a new instance of the <see cref="FormMain"/> class.
        /// </summary>
        public FormMain(IConstraintManager constraintManager)
        {
            // The presenter exists before InitializeComponent wires any event handler that calls
            // into it.
            Presenter = new MainPresenter(this);
            ConstraintManager = constraintManager;

            InitializeComponent();

            // Optimierung Grafik
            DoubleBuffered = true;

            // These tags must be set before SetPolicyAndExtenders, which asks FeatureSettings
            // whether each tagged item is visible; FindMenuItemById also matches extender anchors
            // against them.
            importPvsolToolStripMenuItem.Tag = "PV5-36"; // Import
            bestellenToolStripMenuItem.Tag = "PV5-27"; // Bestellen
            webseiteToolStripMenuItem.Tag = "PV5-22"; // Webseite
            umRichterToolStripMenuItem.Tag = "PV5-56"; // Batterie-Wechselrichter
            lastgangToolStripMenuItem.Tag = "PV5-16"; // Lastgang
            batterieToolStripMenuItem.Tag = "PV5-15"; // Batterie
            generatorToolStripMenuItem.Tag = "PV5-21"; // Generator
            bezugstarifeToolStripMenuItem.Tag = "PV5-11"; // Bezugstarife
            ladereglerToolStripMenuItem.Tag = "PV5-45"; // Einspeisetarife
            languageToolStripMenuItem.Tag = "PV5-17"; // Sprache
            oeffnenToolStripMenuItem.Tag = "PV5-28"; // Projekt öffnen

            // Composed from two resource strings and the product name; SetMainFormText repeats
            // this so the caption follows later language changes.
            hilfeToolStripMenuItem.Text = String.Format(
                Resources.RS_HilfeFuer, ProgramInfo.ProductName,
                Resources.RS_Hilfe);

            // Toolstrip renderer setzen. Aufruf erst möglich wenn alle MenueItems auf dieser Form sichtbar sind.
            // Deshalb hier im Konstruktor.
            MenueStrip.Renderer = new GardazoRenderer();
            // Shared GUI configuration is applied before ConfigureFormMain sizes the window and
            // panels from the ini values.
            GuiConfig.Instance.ConfigureControls(this);
            ConfigureFormMain();

            // Set the main form's icon
            ShowIcon = true;

            // Needed, so that the main form also is shown in the windows task bar
            ShowInTaskbar = true;

            // Add Handler for Closing the Menu Item
            AddHandlerToMenuesAndToolstrips();
            // Order matters: the language items exist before SetPolicyAndExtenders walks the
            // menus, and LoadExtenders runs last, so extender entries go into menus whose
            // visibility and resources are already set.
            SetLanguageMenueItems();
            SetPolicyAndExtenders();
            // Shows the product name and version and, if a project file is loaded, its file name
            // in the title.
            SetMainFormText();
            LoadExtenders();

            // Published for code outside this form; these fields hold the values from construction
            // time.
            StaticHandle3D = Handle;
            StaticPresenter = Presenter;
            StaticWindowState = WindowState;
            YearlyEnergyChartToolStripMenuItem.Visible = false;
        }

        #endregion

        #region Events

        #region Events FormMain [Alphabetical]

        /// <summary>
        ///     Opens new Batteries in the database editor
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void BatteryToolStripMenuItemClick(object sender, EventArgs e)
        {
            // Unlike NeuesProjekt, which sets the form's Cursor property and resets it afterwards,
            // the database handlers only set Cursor.Current and do not restore it.
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            // The editor is opened on a list holding only the battery prototype GUID.
            // referenceDataChanged is passed by ref, but its value is not read after the call.
            var guids = new List<Guid> { ProgramInfo.PrototypeBat };
            var referenceDataChanged = false;
            var pvdbViewLoader = new PVDBViewLoader();
            // The generator, inverter and battery-inverter handlers follow the same pattern with
            // false and a null last argument, and differ only in the prototype GUID and the loader
            // method.
            pvdbViewLoader.LoadBatterieView(
                false,
                guids,
                ref referenceDataChanged,
                null);
        }

        /// <summary>
        ///     Closes Application
        /// </summary>
        private void BeendenToolStripMenuItemClick(object sender, EventArgs e)
        {
            // Close raises FormClosing, so the Exit item goes through the same save prompt and ini
            // handling as closing the window.
            Close();
        }

        /// <summary>
        /// Opens the order slip
        /// </summary>
        private void BestellscheineToolStripMenuItemClick(object sender, EventArgs e)
        {
            WebFunctions.OpenUrl(Resources.RS_BestellscheinPdf);
        }

        /// <summary>
        ///     Opens WebSite to Order
        /// </summary>
        private void BestellSeiteToolStripMenuItemClick(object sender, EventArgs e)
        {
            WebFunctions.OpenUrl(Resources.RS_Onlineshop);
        }

        /// <summary>
        ///     Open new DemandTariffs in the database editor
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void BezugstarifeToolStripMenuItemClick(object sender, EventArgs e)
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var pvdbViewLoader = new PVDBViewLoader();
            // The demand tariff editor gets the default demand tariff instead of a list of
            // prototype GUIDs.
            pvdbViewLoader.LoadDemandTariffView(false, DBQuareTixDefaults.DemandTariff, false);
        }

        /// <summary>
        ///     Imports data from pdb contents to current database
        /// </summary>
        private void DatenbankImportierenToolStripMenuItem1Click(object sender, EventArgs e)
        {
            try
            {
                // The form stays disabled for the whole import so its menus cannot be used
                // meanwhile; the finally block enables it again even if ImportDb throws.
                Enabled = false;
                var pvdbViewLoader = new PVDBViewLoader();
                pvdbViewLoader.ImportDb();
            }
            finally
            {
                Enabled = true;
            }
        }

        /// <summary>
        ///     Exports data from current database to pdb file
        /// </summary>
        private void DatenbankExportierenToolStripMenuItem1Click(object sender, EventArgs e)
        {
            // Unlike the import, the export leaves the form enabled while it runs.
            var pvdbViewLoader = new PVDBViewLoader();
            pvdbViewLoader.ExportDb();
        }

        /// <summary>
        ///     Öffnet neues PV-Modul in der Datenbankansicht
        ///     Vorbedingung: -
        ///     Nachbedingung: -
        /// </summary>
        private void DirektEinzelmodulToolStripMenuItemClick(object sender, EventArgs e)
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var referenceDataChanged = false;
            var pvdbViewLoader = new PVDBViewLoader();
            // The single-module editor gets the module prototype directly rather than a GUID list.
            pvdbViewLoader.LoadPVModuleView(false, ProgramInfo.PrototypePvModule,
                ref referenceDataChanged, false);
        }

        /// <summary>
        ///     Opens the favorites configuration
        /// </summary>
        private void FavoritenToolStripMenuItemClick(object sender, EventArgs e)
        {
            Presenter.ConfigureFavorites();
        }

        /// <summary>
        ///     Registers the program
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void FirmaEintragenToolStripMenuItemClick(object sender, EventArgs e)
        {
            // After registering, the registration page is refreshed if it is showing and the title
            // is rebuilt.
            Presenter.Register();
            UpdateRegistrationPage();
            SetMainFormText();
        }

        /// <summary>
        /// Refreshes through the presenter only when the page last loaded is named like
        /// UcRegistration. nameof gives the plain type name, so that page's Name has to be exactly
        /// that string. M_CurrentView is dereferenced, so a page must have been loaded.
        /// </summary>
        private void UpdateRegistrationPage()
        {
            if (M_CurrentView.Name == nameof(UcRegistration))
            {
                Presenter.RefreshView();
            }
        }

        /// <summary>
        ///     Lädt die Extensions
        /// </summary>
        private void LoadExtenders()
        {
            // Returns without composing when no extension path is configured; otherwise only the
            // first configured path is loaded.
            if (ProgramInfo.ExtensionPaths.Count() == 0)
            {
                return;
            }

            var extensionPath = ProgramInfo.ExtensionPaths[0];

            // AssemblyCatalog loads the assembly at that path, and ComposeParts fills the
            // ImportMany property on this form with every exported IMenueExtender.
            var catalog = new AssemblyCatalog(extensionPath);
            var container = new CompositionContainer(catalog);

            AttributedModelServices.ComposeParts(container, this);

            foreach (var mex in MenueExtenders)
            {
                // The extender's BeforeMenuItemId is matched against menu item Tags, and the new
                // entry is placed right after that item in the same drop-down. For example, if the
                // anchor sits at index 2, the entry is inserted at index 3.
                var beforeMenuItem = FindMenuItemById(mex.BeforeMenuItemId);
                var parentMenuItem = beforeMenuItem.OwnerItem as ToolStripMenuItem;

                var idx = parentMenuItem.DropDownItems.IndexOf(beforeMenuItem);

                var indexedMenueItem = new ToolStripMenuItem(mex.Name, null, null, "extenderToolStripMenuItem");
                // The lambda captures mex, and since C# 5 each foreach iteration has its own
                // variable, so each entry calls its own extender.
                indexedMenueItem.Click += (z, y) =>
                {
                    try
                    {
                        // The plugin receives the user projects directory and the climate
                        // directory and reports back through Result on the same object.
                        var pProjectData = new PluginProjectDataModel
                        {
                            UserDirectory = ConfigInfo.UserProjectsDir,
                            ClimateDirectory = ConfigInfo.MeteoDir
                        };

                        // A true result from the save prompt ends the run before the plugin is
                        // called, just as the same result cancels closing in MainForm_FormClosing.
                        if (Presenter.SpeichernDialog())
                        {
                            return;
                        }

                        mex.OnClick(pProjectData);

                        // The plugin's data is copied into the project and the message box appears
                        // only when Result is 1; any other value skips both.
                        if (pProjectData.Result == 1)
                        {
                            Presenter.SetCursorWaiting();
                            Presenter.SetDataFromPlugin(pProjectData);
                            MessageBox.Show("Projektdaten wurden us-pvsystempackage eingelesen");
                        }
                    }
                    finally
                    {
                        // Runs on every exit, including the early return and exceptions from the
                        // plugin, so the view is always refreshed and the cursor reset.
                        Presenter.RefreshView();
                        Presenter.SetCursorDefault();
                    }
                };
                parentMenuItem.DropDownItems.Insert(idx + 1, indexedMenueItem);
            }
        }

        #region Events Help Page

        /// <summary>
        ///     Opens user-pdf
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void HandbuchToolStripMenuItemClick(object sender, EventArgs e)
        {
            // Process.Start hands the handbook path to the shell, which opens it with the program
            // associated with the file type.
            Process.Start(ConfigInfo.HandbuchPath);
        }

        #endregion

        /// <summary>
        ///     Opens the manufacturer's web site
        /// </summary>
        private void HerstellerSeiteToolStripMenuItemClick(object sender, EventArgs e)
        {
            WebFunctions.OpenUrl(Resources.RS_Gardazo);
        }

        /// <summary>
        ///     Imports a project from PV*SOL
        /// </summary>
        private void ImportPvsolToolStripMenuItemClick(object sender, EventArgs e)
        {
            // An empty path is passed here, while MainForm_DragDrop passes the dropped file's path
            // to the same method.
            Presenter.ImportFromPvsol(string.Empty);
        }

        /// <summary>
        ///     Aktualisierungen Wechselrichter
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void InvertergridToolStripMenuItemClick(object sender, EventArgs e)
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var guids = new List<Guid> { ProgramInfo.PrototypeInv };
            var referenceDataChanged = false;
            var pvdbViewLoader = new PVDBViewLoader();
            pvdbViewLoader.LoadInvGridView(false, guids,
                ref referenceDataChanged, null);
        }

        /// <summary>
        ///     Aktualisierung Batterie-Wechselrichter
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void InvertertypToolStripMenuItem1Click(object sender, EventArgs e)
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var guids = new List<Guid> { ProgramInfo.PrototypeBatInv };
            var referenceDataChanged = false;
            var pvdbViewLoader = new PVDBViewLoader();
            pvdbViewLoader.LoadInvBatterieView2(false,
                guids, ref referenceDataChanged, null);
        }

        /// <summary>
        /// FormKeyDown ist ein Eventhandler für das Event KeyDown.
        /// Anzeige zwischen den Seiten bei Strg+Tab.
        /// </summary>
        /// <param name="sender"> Das Objekt welches das Event ausgelöst hat.</param>
        /// <param name="popupWebBrowserFormularEventArgs"> Mitgelieferte Daten zum Event.</param>
        private void MainForm_KeyDown(object sender, KeyEventArgs popupWebBrowserFormularEventArgs)
        {
            // Ctrl+PageDown (Keys.Next) or Ctrl+Tab without Shift moves forward. KeyPreview is set
            // in InitializeComponent, so the form receives these keys before the focused control.
            if (popupWebBrowserFormularEventArgs.Control && ((popupWebBrowserFormularEventArgs.KeyCode == Keys.Next) ||
                                                             (!popupWebBrowserFormularEventArgs.Shift &&
                                                              (popupWebBrowserFormularEventArgs.KeyCode == Keys.Tab))))
            {
                Presenter.GoToNextPage.Invoke();
            }
            // Ctrl+PageUp (Keys.Prior) or Ctrl+Shift+Tab moves back. The Shift test on Tab and the
            // different key codes keep the two conditions from both matching one key press.
            if (popupWebBrowserFormularEventArgs.Control && ((popupWebBrowserFormularEventArgs.KeyCode == Keys.Prior) ||
                                                             (popupWebBrowserFormularEventArgs.Shift &&
                                                              (popupWebBrowserFormularEventArgs.KeyCode == Keys.Tab))))
            {
                Presenter.GoToPreviousPage.Invoke();
            }
        }

        /// <summary>
        ///     Öffnet Einspeisetarife in der Datenbankansicht
        ///     Vorbedingung: -
        ///     Nachbedingung: -
        /// </summary>
        private void LadereglerToolStripMenuItemClick(object sender, EventArgs e)
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var pvdbViewLoader = new PVDBViewLoader();
            // The production tariff editor opens on the default production tariff, mirroring the
            // demand tariff handler.
            pvdbViewLoader.LoadProductionTarifView(false, DBQuareTixDefaults.ProductionTariff, false);
        }

        /// <summary>
        ///     Opens the load profile dialog
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void LastgangToolStripMenuItemClick(object sender, EventArgs e)
        {
            new PvsolWrapper().LastgangDialogStarten();
        }

        /// <summary>
        ///     Passt Statusfenster und Meldungsleiste an die Fenstergröße an
        /// </summary>
        private void MainForm_SizeChanged(object sender, EventArgs e)
        {
            // When minimized, the 3D view loader gets state 2. When maximized, it gets state 1,
            // sent after the size caps are applied. A plain resize sends no state.
            if (WindowState == FormWindowState.Minimized)
            {
                Visual3DViewLoader.SetApplState3D(2);
            }
            else
            {
                // Maximale Breite des Statusfensters
                var maxProjectStatusSize = new Size((int)Math.Ceiling(Width * WidthOfProjectStatus),
                    0);
                // Korrektur bei History unter Fensterbreite (kann bei kleinem Bildschirm nach dem gespeicherten Wert noch vorkommen)
                if (Pa_Projektstatus.Width > maxProjectStatusSize.Width)
                    Pa_Projektstatus.Width = maxProjectStatusSize.Width;

                // Maximale Höhe der Meldungsstatuszeile
                var maxHeightMessasges = new Size(0, (int)Math.Ceiling(Height * HeightOfMessages));
                // Korrektur bei Meldungsstatusfensterhöhe unter Fensterhöhe (kann bei kleinem Bildschirm nach dem gespeicherten Wert noch vorkommen)
                if (PanelMeldungen.Height > maxHeightMessasges.Height)
                    PanelMeldungen.Height = maxHeightMessasges.Height;
                // Once the message panel is capped, its height is recomputed from the error bar
                // rows. For the status cap, a window 1005 pixels wide gives Ceiling(301.5) = 302,
                // so a saved width of 350 is cut to 302.
                SetMeldungenHeight(PanelMeldungen);

                if (WindowState == FormWindowState.Maximized)
                {
                    Visual3DViewLoader.SetApplState3D(1);
                }
            }
        }

        /// <summary>
        ///     Opens the generator in the database editor
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void ModulToolStripMenuItemClick(object sender, EventArgs e)
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            var guids = new List<Guid> { ProgramInfo.PrototypeGenerator };
            var referenceDataChanged = false;
            var pvdbViewLoader = new PVDBViewLoader();
            pvdbViewLoader.LoadGeneratorView(false,
                guids, ref referenceDataChanged, null);
        }

        /// <summary>
        ///     Opens an existing project
        /// </summary>
        private void OeffnenToolStripMenuItemClick(object sender, EventArgs e)
        {
            Presenter.OpenProject();
        }

        /// <summary>
        ///     Checks for a program update
        /// </summary>
        private void UpdateToolStripMenuItemClick(object sender, EventArgs e)
        {
            Presenter.TestForUpdate();
        }

        /// <summary>
        ///     Opens a template
        /// </summary>
        private void VorlageOeffnenToolStripMenuItemClick(object sender, EventArgs e)
        {
            Presenter.OpenTemplateDialog();
        }

        /// <summary>
        ///     Saves the project as template
        /// </summary>
        private void VorlageSpeichernToolStripMenuItemClick(object sender, EventArgs e)
        {
            Presenter.VorlageSpeichern();
        }

        /// <summary>
        ///     Opens the photovoltaics web page
        /// </summary>
        private void WebseiteToolStripMenuItemClick(object sender, EventArgs e)
        {
            WebFunctions.OpenUrl(Resources.RS_PagePhotovol);
        }

        /// <summary>
        ///     Opens the yearly energy chart
        /// </summary>
        private void YearlyEnergyChartToolStripMenuItemClick(object sender, EventArgs e)
        {
            // The constant target name is passed to Process.Start instead of a path; the menu item
            // is hidden in the constructor.
            Process.Start(YearlyEnergyChartTarget);
        }

        #endregion

        /// <summary>
        ///     Oeffnet neues Projekt
        ///     Vorbedingung:keine
        ///     Nachbedingung:Neues Projekt ist geöffnet
        /// </summary>
        private void MenueFileNew_Click(object sender, EventArgs eventArgs)
        {
            NeuesProjekt();
        }

        /// <summary>
        ///     Opens new project
        /// </summary>
        public void NeuesProjekt()
        {
            // Sets the form's own Cursor property and sets it back to the default once the
            // presenter call returns.
            Cursor = ColorsPV.Instance.GardazoWaitCursor;
            Presenter.NeuesProjekt();
            Cursor = Cursors.Default;
        }

        /// <summary>
        ///     Öffnet die Einstellungen
        ///     Vorbedingung:keine
        ///     Nachbedingung:Einstellungen sichtbar
        /// </summary>
        private void ShowFormSettings(SettingsGroup settingsGroup)
        {
            // Every settings entry opens the same dialog on a different SettingsGroup. Only an OK
            // result adjusts cable sizes and refreshes the view; any other result skips both
            // steps.
            var formSettings = new FormSettings(settingsGroup);
            if (formSettings.ShowDialog() != DialogResult.OK)
            {
                return;
            }
            // Cable sizes are fitted to the unit system before the refresh redraws the view.
            ModelClass.Instance.KabelData.ResetCableSizesToFitUnitSystem();
            Presenter.RefreshView();
        }

        /// <summary>
        ///     Opens RegionSettings
        /// </summary>
        private void RegionaleEinstellungenToolStripMenuItemClick(object sender, EventArgs e)
        {
            ShowFormSettings(SettingsGroup.RegionConfig);
        }

        /// <summary>
        ///     Öffnet die Einstellungen zum Zurücksetzen
        ///     Vorbedingung:keine
        ///     Nachbedingung:Einstellungen sichtbar
        /// </summary>
        private void ResetToolStripMenuItemClick(object sender, EventArgs e)
        {
            ShowFormSettings(SettingsGroup.Reset);
        }

        /// <summary>
        ///     Opens program configuration
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void SettingsProgramToolStripMenuItemClick(object sender, EventArgs e)
        {
            ShowFormSettings(SettingsGroup.ProgramConfig);
		}

		/// <summary>
		/// Opens user data
		/// </summary>
		private void SettingsUserDataToolStripMenuItemClick(object sender, EventArgs e)
		{
			ShowFormSettings(SettingsGroup.UserData);
		}

        #region Top Menü

        /// <summary>
        ///     Speichert die Ansicht
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void ToolStripMenuItemSave_Click(object sender, EventArgs e)
        {
            // Both save commands refresh the registration page afterwards if it is the one
            // showing.
            Presenter.Speichern();
            UpdateRegistrationPage();
        }

        /// <summary>
        ///     Speichern Unter...
        ///     Vorbedingung:keine
        ///     Nachbedingung:Speicherinformationen sichtbar
        /// </summary>
        private void ToolStripMenuItemSaveAs_Click(object sender, EventArgs e)
        {
            Presenter.SpeichernUnter();
            UpdateRegistrationPage();
        }

        #region Hilfe

        /// <summary>
        ///     Opens About-dialog
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void UeberToolStripMenuItemClick(object sender, EventArgs e)
        {
            ShowAboutBox();
        }

        #endregion

        #endregion

        #region Event Handlers FormMain

        /// <summary>
        ///     Speichert Form-Einstellungen
        /// </summary>
        private void MainForm_FormClosing(object sender, FormClosingEventArgs eventArgs)
        {
			// After a crash the handler returns at once, so nothing goes to the ini, no save
			// prompt appears and the close is not cancelled.
			if (MainPresenter.IsCrashed)
			{
				return;
			}

	        // Geometry is copied into the ini object before the save prompt, so it is captured
	        // even if the close is then cancelled; it reaches disk only when closing goes ahead.
	        PrepareSaveIni();

            // A true result from the save prompt cancels the close, and the block below is
            // skipped.
            eventArgs.Cancel = Presenter.SpeichernDialog();

            if (!eventArgs.Cancel)
            {
                // A requested ini reset deletes the ini file and then calls the static SaveIni;
                // otherwise the current instance is saved.
                if (IniObj.Instance.ResetIni)
                {
                    IniObj.Instance.DeleteIniFile();
                    IniObj.SaveIni();
                }
                else
                {
                    IniObj.Instance.Save();
                }
                // A requested database reset first offers to save the database and then deletes
                // the user database file; answering No skips only the save.
                if (IniObj.Instance.ResetDb)
                {
                    {
                        if (MessageBox.Show(Resources.RS_DatenbankSpeichernVorZurücksetzen,
                            ProgramInfo.ProgrammNameVersionRelease,
                            MessageBoxButtons.YesNo) ==
                            DialogResult.Yes)
                        {
                            Presenter.SaveDb();
                        }
                    }
                    {
                        // The user database file is deleted once the optional save has completed,
                        // because the reset request must take effect once closing goes ahead.
                        File.Delete(ConfigInfo.DbUserPath);
                    }
                }
            }
            // Both reset flags are cleared only when closing goes ahead, so a cancelled close keeps
            // a requested reset.
            if (!eventArgs.Cancel)
            {
                IniObj.Instance.ResetIni = false;
                IniObj.Instance.ResetDb = false;
            }
        }

        /// <summary>
        ///     Accepts dropped project and import files
        /// </summary>
        private void MainForm_DragEnter(object sender, DragEventArgs e)
        {
            // Copy is signalled as soon as one dropped file has an accepted extension, and the
            // remaining files are not checked.
            if (!e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                return;
            }

            var files = (string[])e.Data.GetData(DataFormats.FileDrop);
            foreach (var file in files)
            {
                // GetExtension keeps the leading dot, so its result matches the constants
                // directly; the ?? covers its null result for a null path.
                var extension = Path.GetExtension(file) ?? "";
                if (extension.Equals(ProjectFileExtension) || extension.Equals(TemplateFileExtension) ||
                    extension.Equals(ImportFileExtension))
                {
                    e.Effect = DragDropEffects.Copy;
                    break;
                }
            }
        }

        /// <summary>
        ///     Opens or imports the first suitable dropped file
        /// </summary>
        private void MainForm_DragDrop(object sender, DragEventArgs e)
        {
            // Only the first file with a recognised extension is handled. Project and template
            // files open through OpenFixProject, and import files go to ImportFromPvsol. Dropping
            // a.txt, b.import and c.project imports b.import and ignores c.project.
            var files = (string[])e.Data.GetData(DataFormats.FileDrop);
            if (!e.Data.GetDataPresent(DataFormats.FileDrop, false))
            {
                return;
            }

            foreach (var file in files)
            {
                var extension = Path.GetExtension(file) ?? "";
                if (extension.Equals(ProjectFileExtension) || extension.Equals(TemplateFileExtension))
                {
                    Presenter.OpenFixProject(file);
                    break;
                }
                if (extension.Equals(ImportFileExtension))
                {
                    Presenter.ImportFromPvsol(file);
                    break;
                }
            }
        }

        /// <summary>
        ///     Öffnet neues Projekt aus einer Vorlage
        ///     Vorbedingung:keine
        ///     Nachbedingung:Projekt wird geöffnet
        /// </summary>
        private void NeuMitVorlageToolStripMenuItemClick(object sender, EventArgs e)
        {
            Presenter.NeuMitVorlage();
        }

        private void ToolStrip_DropDownClosed(object sender, EventArgs e)
        {
            // AddHandlerToMenuesAndToolstrips wires this pair to each top-level menu item. Opening
            // a menu turns the strip text black, and closing it restores the configured main-menu
            // colour.
            MenueStrip.ForeColor = ColorsPV.Instance.MainMenuForeColor;
        }

        private void ToolStrip_DropDownOpened(object sender, EventArgs e)
        {
            MenueStrip.ForeColor = Color.Black;
        }

        #endregion

        /// <summary>
        ///     Update the FormMain title ( ProductVersionDate )
        /// </summary>
        public void SetMainFormText()
        {
            // The file name is added in parentheses only when it is non-empty and does not end
            // with FileEndingsPV.DataPath. A loaded Roof.project gives the program name and
            // version followed by "(Roof.project)".
            var productVersionAndRelease = ProgramInfo.ProgrammNameVersionRelease;
            if (ModelClass.Instance.FileName != null && ModelClass.Instance.FileName != string.Empty &&
                !ModelClass.Instance.FileName.EndsWith(FileEndingsPV.DataPath))
            {
                productVersionAndRelease = string.Format("{0} ({1})",
                    productVersionAndRelease, Path.GetFileName(ModelClass.Instance.FileName));
            }

            Text = productVersionAndRelease;
            // Rebuilt here so the help caption uses the current language resources.
            hilfeToolStripMenuItem.Text = String.Format(Resources.RS_HilfeFuer, ProgramInfo.ProductName,
                Resources.RS_Hilfe);
        }

		/// <summary>
		///     Stores window size, message bar height and status width in the ini configuration
		/// </summary>
		private void PrepareSaveIni()
		{
			// Writes only into the shared ini object; saving to disk happens in
			// MainForm_FormClosing.
			var m_ProgramGUIConfig = IniObj.Instance.ProgramGUIConfig;

			// remember maximized state
			m_ProgramGUIConfig.FensterMax = WindowState == FormWindowState.Maximized;

			// Fenstergröße nur im normalen Zustand vermerken
			if (WindowState == FormWindowState.Normal)
			{
				// The size is kept only in the normal state, so closing while maximized keeps the
				// last normal size together with FensterMax.
				m_ProgramGUIConfig.FensterGroesseX = Size.Width;
				m_ProgramGUIConfig.FensterGroesseY = Size.Height;
			}

			// Vermerken, falls die Meldungsstatuszeile verschoben wurde
			m_ProgramGUIConfig.HoeheMeldungen = PanelMeldungen.Height;

			// Merken, wenn Hin/Weg-Splitter benutzt wurde
			if (m_ProgramGUIConfig.StatusAnzeigen)
			{
				// The status width is stored only while the status panel is shown.
				// ShrinkOrGrowProjectStatus narrows the panel to 20 pixels when it is hidden, and
				// that width must not replace the saved one.
				m_ProgramGUIConfig.BreiteStatus = Pa_Projektstatus.Width;
			}
		}

        /// <summary>
        ///     Adds a EventListener to all Menus
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        private void AddHandlerToMenuesAndToolstrips()
        {
            // OfType skips non-menu items among the top-level entries, and only top-level
            // drop-downs are hooked, not nested submenus.
            foreach (var item in MenueStrip.Items.OfType<ToolStripMenuItem>())
            {
                item.DropDownClosed += ToolStrip_DropDownClosed;
                item.DropDownOpened += ToolStrip_DropDownOpened;
            }
        }

        /// <summary>
        ///     Shows the About-Dialog
        ///     Preconditions: -
        ///     Postconditions: -
        /// </summary>
        public void ShowAboutBox()
        {
            // The dialog gets an InfoPresenter built with 0; after the dialog closes, the title
            // and the registration page are refreshed, as in the license handler.
            var fInfo = new FormInfo();
            fInfo.SetPresenter(new InfoPresenter(0, fInfo));
            fInfo.ShowDialog();
            SetMainFormText();
            UpdateRegistrationPage();
        }

        /// <summary>
        ///     Sets window size, status width and message bar height from the ini configuration
        /// </summary>
        private void ConfigureFormMain()
        {
            FormBorderStyle = FormBorderStyle.Sizable;
            var programGuiConfig = IniObj.Instance.ProgramGUIConfig;
            // The saved size is applied first; with FensterMax the window is then maximized, and
            // the saved size remains the normal size.
            Size = new Size(programGuiConfig.FensterGroesseX, programGuiConfig.FensterGroesseY);
            if (programGuiConfig.FensterMax)
            {
                WindowState = FormWindowState.Maximized;
            }

            // Startwerte, falls noch nichts gespeichert wurde
            if (programGuiConfig.HoeheMeldungen == 0 && programGuiConfig.BreiteStatus == 0)
            {
                // When both stored values are 0, start values are derived. Maximized windows use
                // 20% of the working-area height and 30% of its width: an area 1033 high and 1913
                // wide gives Ceiling(206.6) = 207 and Ceiling(573.9) = 574. Otherwise fixed values
                // of 80 and 220 pixels apply.
                if (programGuiConfig.FensterMax)
                {
                    programGuiConfig.HoeheMeldungen = (int)Math.Ceiling(Screen.PrimaryScreen.WorkingArea.Height * 0.2);
                    programGuiConfig.BreiteStatus = (int)Math.Ceiling(Screen.PrimaryScreen.WorkingArea.Width * 0.3);
                }
                else
                {
                    programGuiConfig.HoeheMeldungen = 80;
                    programGuiConfig.BreiteStatus = 220;
                }
            }

            if (programGuiConfig.FensterMax)
            {
                // Maximized windows take the caps from the primary screen's working area, others
                // from the form's current size. A 0 in a MaximumSize dimension leaves that
                // dimension unlimited.
                Pa_Projektstatus.MaximumSize = new Size((int)Math.Ceiling(Screen.PrimaryScreen.WorkingArea.Width * WidthOfProjectStatus), 0);
                PanelMeldungen.MaximumSize = new Size(0, (int)Math.Ceiling(Screen.PrimaryScreen.WorkingArea.Height * HeightOfMessages));
            }
            else
            {
                Pa_Projektstatus.MaximumSize = new Size((int)Math.Ceiling(Width * WidthOfProjectStatus), 0);
                PanelMeldungen.MaximumSize = new Size(0, (int)Math.Ceiling(Height * HeightOfMessages));
            }

            PanelMeldungen.Height = programGuiConfig.HoeheMeldungen;
            // A saved status width above the cap is clipped, and the clipped value is written back
            // to the ini config as well.
            if (programGuiConfig.BreiteStatus > Pa_Projektstatus.MaximumSize.Width)
            {
                programGuiConfig.BreiteStatus = Pa_Projektstatus.MaximumSize.Width;
            }
            Pa_Projektstatus.Width = programGuiConfig.BreiteStatus;
            // The message panel height is then corrected from the error bar rows, which can
            // override the saved height.
            SetMeldungenHeight(PanelMeldungen);

            BackColor = ColorsPV.Instance.SeperatorInMainform;
            splitterProjektstatus.BackColor = ColorsPV.Instance.SeperatorInMainform;
            splitterMeldungen.BackColor = ColorsPV.Instance.SeperatorInMainform;
        }

        /// <summary>
        ///     Write Menu Properties
        /// </summary>
        private void SetPolicyAndExtenders()
        {
            // Shrinks or grows the project status window
            ShrinkOrGrowProjectStatus();

            // Resources are reapplied per item by its Name, which sets texts for the current
            // culture; visibility comes from FeatureSettings only for items that carry a Tag.
            var resources = new ComponentResourceManager(typeof(FormMain));

            foreach (var item in MenueStrip.Items)
            {
                if (item is ToolStripMenuItem)
                {
                    var tsmi = item as ToolStripMenuItem;
                    if (tsmi.Tag != null)
                    {
                        var isVisible = FeatureSettings.Inst.GuiItemVisible(tsmi.Tag.ToString());
                        tsmi.Visible = isVisible;
                    }
                    resources.ApplyResources(tsmi, tsmi.Name);
                }
                // Every ToolStripMenuItem is also a ToolStripDropDownItem, so both branches run
                // for a top menu: first its own tag and resources, then the walk over its
                // children.
                if (item is ToolStripDropDownItem)
                {
                    SetVisibilityOfDropDownItem(item as ToolStripDropDownItem, resources);
                }
            }

            // Set last, so it overrides whatever the tag walk decided for the license manager
            // item.
            lizenzmanagerToolStripMenuItem.Visible = ProgramInfo.HasLicenseManager;
        }

        #region Handler

        /// <summary>
        ///     Opens online help
        ///     Preconditions: current view has a Tag-Property
        ///     Postconditions: online help is shown
        /// </summary>
        private void HilfeToolStripMenuItemClick(object sender, EventArgs eventArgs)
        {
            // Bound to the help menu item and to the form's HelpRequested event, which F1 raises.
            // The current page's Tag is the help key, and nothing happens when it has no Tag.
            if (M_CurrentView.Tag != null)
            {
                new ConfigController().ShowHelp(M_CurrentView.Tag.ToString());
            }
        }

        #endregion

        #region Translation

        /// <summary>
        ///     Sets the ChosenLanguage property of LanguageList instance.
        ///     The change is also written to INI config controller.
        /// </summary>
        private void LanguageMenuItem_Click(object sender, EventArgs e)
        {
            Cursor = ColorsPV.Instance.GardazoWaitCursor;

            // The Tag holds the language tag assigned in SetLanguageMenueItems.
            var langTag = ((ToolStripMenuItem)sender).Tag.ToString();
            languageList.SetLanguage(langTag);
            // Order: the language is set, pages are reset for translation, menu resources are
            // reapplied, and then the check mark moves to the chosen item.
            Presenter.ResetPagesForTranslation.Invoke(StatusObserver);
            ChangeVisibleControlLanguage();
            CheckLanguageMenueItem();

            Cursor = Cursors.Default;
        }

        /// <summary>
        ///     Creates the languages menue item. Should be called just once in MainForm's CTOR.
        ///     Event handlers for click yield to method LanguageMenuItem_Click.
        /// </summary>
        private void SetLanguageMenueItems()
        {
            // Clearing first replaces any existing entries with one item per visible language,
            // each wired to LanguageMenuItem_Click.
            languageToolStripMenuItem.DropDownItems.Clear();

            languageList = new LanguageList(FeatureSettings.Inst, IniObj.Instance);
            foreach (var language in languageList.VisibleLanguageList)
            {
                var tsi = languageToolStripMenuItem.DropDownItems.Add(language.LanguageName);
                tsi.Tag = language.LanguageTag;
                tsi.Click += LanguageMenuItem_Click;
            }

            CheckLanguageMenueItem();
        }

        private void CheckLanguageMenueItem()
        {
            // Every entry is treated as a ToolStripMenuItem with a Tag, as built in
            // SetLanguageMenueItems; items whose tag equals ChosenLanguage are checked and all
            // others unchecked.
            foreach (ToolStripItem language in languageToolStripMenuItem.DropDownItems)
            {
                var item = language as ToolStripMenuItem;
                item.Checked = language.Tag.ToString() == languageList.ChosenLanguage;
            }
        }

        #endregion

        /// <summary>
        ///     Applies the translated resources to the menu and refreshes the view
        /// </summary>
        private void ChangeVisibleControlLanguage()
        {
            var resources = new ComponentResourceManager(typeof(FormMain));

            foreach (var item in MenueStrip.Items)
            {
                if (item is ToolStripMenuItem)
                {
                    resources.ApplyResources(item, (item as ToolStripMenuItem).Name);
                }

                if (item is ToolStripDropDownItem)
                {
                    SetVisibilityOfDropDownItem(item as ToolStripDropDownItem, resources);
                }
            }

            // After the menus are updated, pending errors are collected and sent, the title is
            // rebuilt, the view is refreshed and the wrapper's DLL is initialized again.
            ErrorController.Instance.CollectErrorsAndSend();
            SetMainFormText();
            Presenter.RefreshView();

            var pvSolApi = new PvsolWrapper();
            pvSolApi.InitializeDll();
        }

        /// <summary>
        ///     Sets the visibility of drop down item.
        /// </summary>
        /// <param name="item">The menu item.</param>
        /// <param name="resources">The ressoures.</param>
        private void SetVisibilityOfDropDownItem(ToolStripDropDownItem item, ComponentResourceManager resources)
        {
            // When the parent's Tag equals FeatureSettings._ParameterToShowAlwaysOnM, every tagged
            // child is shown regardless of its own feature setting.
            var tsiTag = item.Tag;

            // Children of this item are always shown.
            var AlwaysDisplay = FeatureSettings._ParameterToShowAlwaysOnM.Equals(tsiTag);

            foreach (var tsmItem in item.DropDownItems.OfType<ToolStripDropDownItem>())
            {
                if (tsmItem.Tag != null)
                {
                    tsmItem.Visible = AlwaysDisplay || FeatureSettings.Inst.GuiItemVisible(tsmItem.Tag.ToString());
                }
                // Available is false for items that are not shown; their text is cleared instead
                // of loaded from resources, and the parent's AutoSize is switched on.
                if (!tsmItem.Available)
                {
                    tsmItem.Text = String.Empty;
                    item.AutoSize = true;
                }
                else
                {
                    resources.ApplyResources(tsmItem, tsmItem.Name);
                }
                // Recurses into each drop-down child, so tagged items at any depth are handled;
                // OfType skips separators.
                SetVisibilityOfDropDownItem(tsmItem, resources);
            }
        }

        /// <summary>
        ///     Finds menu items by tags
        /// </summary>
        /// <param name="tag">Tag of the menu item</param>
        /// <returns>null if the menu item was not found, else a ToolStripMenuItem</returns>
        private ToolStripMenuItem FindMenuItemById(string tag)
        {
            // Depth-first: each top-level item is tested, then its submenus through
            // GetAllToolStripMenuItem, before the next top-level item. The first match wins, so a
            // duplicated tag resolves to the earliest entry in menu order.
            foreach (var item in MenueStrip.Items.OfType<ToolStripMenuItem>())
            {
                var ti = item;

                if (ti.Tag != null && ti.Tag.Equals(tag))
                {
                    return ti;
                }

                ti = GetAllToolStripMenuItem(ti, tag);

                if (ti != null)
                {
                    return ti;
                }
            }

            return null;
        }

        /// <summary>
        ///     Searches the sub menus of a menu item recursively for a tag
        /// </summary>
        /// <param name="toolStripMenuItem">The menu item to search.</param>
        /// <param name="menuItemId">Tag of the menu item</param>
        /// <returns>null if the menu item was not found, else a ToolStripMenuItem</returns>
        public ToolStripMenuItem GetAllToolStripMenuItem(ToolStripMenuItem toolStripMenuItem, string menuItemId)
        {
            // Separators and other items that are not drop-down items are skipped; the search
            // descends into each remaining entry before moving to its next sibling.
            foreach (var item in toolStripMenuItem.DropDownItems)
            {
                if (!(item is ToolStripDropDownItem))
                {
                    continue;
                }

                var dropDownItem = item as ToolStripDropDownItem;
                if (dropDownItem.Tag != null && dropDownItem.Tag.Equals(menuItemId))
                {
                    return (ToolStripMenuItem)item;
                }

                var found = GetAllToolStripMenuItem((ToolStripMenuItem)item, menuItemId);
                if (found != null)
                {
                    return found;
                }
            }

            return null;
        }

        /// <summary>
        ///     Adapts the project status width depending on project status visibility.
        /// </summary>
        public void ShrinkOrGrowProjectStatus()
        {
            // A width above 20 pixels is taken as the user's width and saved to BreiteStatus. The
            // panel is then set to 20 pixels when StatusAnzeigen is off, or to the saved width
            // when it is on. For example, a 250-pixel panel being hidden saves 250 and shrinks to
            // 20; when shown again, 20 is not saved and 250 returns.
            var minProjectStatusWidth = 20;
            if (Pa_Projektstatus.Width > minProjectStatusWidth)
                IniObj.Instance.ProgramGUIConfig.BreiteStatus = Pa_Projektstatus.Width;
            if (!IniObj.Instance.ProgramGUIConfig.StatusAnzeigen)
                Pa_Projektstatus.Width = minProjectStatusWidth;
            else
                Pa_Projektstatus.Width = IniObj.Instance.ProgramGUIConfig.BreiteStatus;
        }

	    #endregion

        #region Methods

        #region Methods FormMain [Alphabetical]

        /// <summary>
        ///     Loads the current view into the MainForm's work panel
        /// </summary>
        public void LoadPage(Page newPage)
        {
            // A page is added and docked only the first time, so a page shown before is reused
            // rather than added twice.
            var controls = fillPanelNavigationContent.Controls;
            if (!controls.Contains(newPage))
            {
                controls.Add(newPage);
                newPage.Dock = DockStyle.Fill;
            }
            // Index 0 is the front of the z-order, and hiding all other children leaves only this
            // page visible.
            controls.SetChildIndex(newPage, 0);
            M_CurrentView = newPage;
            foreach (var control in controls.OfType<Control>())
            {
                control.Visible = control.Equals(newPage);
            }
        }

        /// <summary>
        ///     Reads out the height of a MessageBar and resizes the height of the panel according to configuration
        /// </summary>
        /// <param name="panelToResize">function does nothing if panelToResize is null</param>
        public static void SetMeldungenHeight(Panel panelToResize)
        {
            // Only UcErrorBar children count. The height is recomputed at 22 pixels per message,
            // for at most 5 messages, when there are fewer than 6 rows or more than 2 rows were
            // added since the last call. For example, 3 rows give 66; 8 rows after 4 give 110; 8
            // rows after 7 leave the height unchanged.
            if (panelToResize == null)
                return;

            // Read out the current height of error bar & the number of Messages
            foreach (var currentControl in panelToResize.Controls)
            {
                if (currentControl is QuareTix.PV.Main.ErrorHandling.UcErrorBar)
                {
                    var ucErrorBar = (QuareTix.PV.Main.ErrorHandling.UcErrorBar)currentControl;
                    var local = ucErrorBar.DgvFehler;
                    var countOfMeldungen = local.Rows.Count;
                    if (countOfMeldungen < 6 ||
                        countOfMeldungen - ucErrorBar.NumberOfMeldungenBefore > 2)
                        panelToResize.Height = Math.Min(5,
                            countOfMeldungen) * 22; // Höhe pro Meldung
                    // The row count is stored on the bar for the next comparison, whether or not
                    // the height changed.
                    ucErrorBar.NumberOfMeldungenBefore =
                        countOfMeldungen;
                }
            }
        }

        /// <summary>
        ///     Removes the control of the current Page.
        /// </summary>
        public void UnLoadPage()
        {
            // Removes hidden pages too, since LoadPage keeps all pages as children; Controls.Clear
            // removes them without disposing them.
            fillPanelNavigationContent.Controls.Clear();
        }

        /// <summary>
        ///     Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #endregion

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds the layout and menus: ApplyResources sets most texts and layout from the form's
        /// resources, each item's Click handler is wired here, and the form-level events for
        /// closing, resizing, drag and drop, F1 help and key preview are attached at the end.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            var resources = new ComponentResourceManager(typeof(FormMain));
            tableLayoutPanelMain = new TableLayoutPanel();
            panelMain = new Panel();
            fillPanelNavigationContent = new Panel();
            splitterMeldungen = new Splitter();
            PanelMeldungen = new Panel();
            splitterProjektstatus = new Splitter();
            Pa_Projektstatus = new Panel();
            PnNavigation = new Panel();
            MenueStrip = new MenuStrip();
            dateiToolStripMenuItem = new ToolStripMenuItem();
            neuToolStripMenuItem = new ToolStripMenuItem();
            neuMitVorlageToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator1 = new ToolStripSeparator();
            oeffnenToolStripMenuItem = new ToolStripMenuItem();
            vorlageOeffnenToolStripMenuItem = new ToolStripMenuItem();
            importPvsolToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator2 = new ToolStripSeparator();
            speichernToolStripMenuItem = new ToolStripMenuItem();
            speichernUnterToolStripMenuItem = new ToolStripMenuItem();
            vorlageSpeichernToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator3 = new ToolStripSeparator();
            beendenToolStripMenuItem = new ToolStripMenuItem();
            datenbankToolStripMenuItem = new ToolStripMenuItem();
            favoritenToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator4 = new ToolStripSeparator();
            batterieToolStripMenuItem = new ToolStripMenuItem();
            umRichterToolStripMenuItem = new ToolStripMenuItem();
            bezugstarifeToolStripMenuItem = new ToolStripMenuItem();
            ladereglerToolStripMenuItem = new ToolStripMenuItem();
            generatorToolStripMenuItem = new ToolStripMenuItem();
            lastgangToolStripMenuItem = new ToolStripMenuItem();
            einzelmodulToolStripMenuItem = new ToolStripMenuItem();
            wechselrichterToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator5 = new ToolStripSeparator();
            datenbankExportierenToolStripMenuItem1 = new ToolStripMenuItem();
            datenbankImportierenToolStripMenuItem1 = new ToolStripMenuItem();
            einstellungenToolStripMenuItem = new ToolStripMenuItem();
            benutzerdatenToolStripMenuItem = new ToolStripMenuItem();
            programmEinstellungenToolStripMenuItem = new ToolStripMenuItem();
            regionaleEinstellungenToolStripMenuItem = new ToolStripMenuItem();
            resetToolStripMenuItem = new ToolStripMenuItem();
            languageToolStripMenuItem = new ToolStripMenuItem();
            hilfeMenueToolStripMenuItem = new ToolStripMenuItem();
            hilfeToolStripMenuItem = new ToolStripMenuItem();
            handbuchToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator6 = new ToolStripSeparator();
            updateToolStripMenuItem = new ToolStripMenuItem();
            webseiteToolStripMenuItem = new ToolStripMenuItem();
            bestellenToolStripMenuItem = new ToolStripMenuItem();
            bestellSeiteToolStripMenuItem = new ToolStripMenuItem();
            bestellscheineToolStripMenuItem = new ToolStripMenuItem();
            herstellerSeiteToolStripMenuItem = new ToolStripMenuItem();
            toolStripSeparator7 = new ToolStripSeparator();
            lizenzmanagerToolStripMenuItem = new ToolStripMenuItem();
            ueberToolStripMenuItem = new ToolStripMenuItem();
            YearlyEnergyChartToolStripMenuItem = new ToolStripMenuItem();
            bindingSource = new BindingSource(components);
            tableLayoutPanelMain.SuspendLayout();
            panelMain.SuspendLayout();
            MenueStrip.SuspendLayout();
            ((ISupportInitialize)bindingSource).BeginInit();
            SuspendLayout();
            //
            // tableLayoutPanelMain
            //
            resources.ApplyResources(tableLayoutPanelMain, "tableLayoutPanelMain");
            tableLayoutPanelMain.Controls.Add(panelMain, 0, 1);
            tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            tableLayoutPanelMain.SetColumnSpan(panelMain, 2);
            //
            // panelMain
            //
            panelMain.Controls.Add(fillPanelNavigationContent);
            panelMain.Controls.Add(splitterMeldungen);
            panelMain.Controls.Add(PanelMeldungen);
            panelMain.Controls.Add(splitterProjektstatus);
            panelMain.Controls.Add(Pa_Projektstatus);
            resources.ApplyResources(panelMain, "panelMain");
            panelMain.Name = "panelMain";
            //
            // fillPanelNavigationContent
            //
            resources.ApplyResources(fillPanelNavigationContent, "fillPanelNavigationContent");
            fillPanelNavigationContent.Name = "fillPanelNavigationContent";
            fillPanelNavigationContent.TabStop = true;
            //
            // splitterMeldungen
            //
            resources.ApplyResources(splitterMeldungen, "splitterMeldungen");
            splitterMeldungen.Name = "splitterMeldungen";
            splitterMeldungen.TabStop = false;
            //
            // PanelMeldungen
            //
            resources.ApplyResources(PanelMeldungen, "PanelMeldungen");
            PanelMeldungen.Name = "PanelMeldungen";
            //
            // splitterProjektstatus
            //
            resources.ApplyResources(splitterProjektstatus, "splitterProjektstatus");
            splitterProjektstatus.Name = "splitterProjektstatus";
            splitterProjektstatus.TabStop = false;
            //
            // Pa_Projektstatus
            //
            resources.ApplyResources(Pa_Projektstatus, "Pa_Projektstatus");
            Pa_Projektstatus.Name = "Pa_Projektstatus";
            //
            // PnNavigation
            //
            resources.ApplyResources(PnNavigation, "PnNavigation");
            PnNavigation.Name = "PnNavigation";
            //
            // MenueStrip
            //
            MenueStrip.BackColor = SystemColors.ActiveBorder;
            resources.ApplyResources(MenueStrip, "MenueStrip");
            MenueStrip.Items.AddRange(new ToolStripItem[]
            {
                dateiToolStripMenuItem,
                datenbankToolStripMenuItem,
                einstellungenToolStripMenuItem,
                languageToolStripMenuItem,
                hilfeMenueToolStripMenuItem
            });
            MenueStrip.Name = "MenueStrip";
            //
            // dateiToolStripMenuItem
            //
            dateiToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[]
            {
                neuToolStripMenuItem,
                neuMitVorlageToolStripMenuItem,
                toolStripSeparator1,
                oeffnenToolStripMenuItem,
                vorlageOeffnenToolStripMenuItem,
                importPvsolToolStripMenuItem,
                toolStripSeparator2,
                speichernToolStripMenuItem,
                speichernUnterToolStripMenuItem,
                vorlageSpeichernToolStripMenuItem,
                toolStripSeparator3,
                beendenToolStripMenuItem
            });
            resources.ApplyResources(dateiToolStripMenuItem, "dateiToolStripMenuItem");
            dateiToolStripMenuItem.Name = "dateiToolStripMenuItem";
            //
            // neuToolStripMenuItem
            //
            neuToolStripMenuItem.Image = Images.neu;
            neuToolStripMenuItem.Name = "neuToolStripMenuItem";
            resources.ApplyResources(neuToolStripMenuItem, "neuToolStripMenuItem");
            neuToolStripMenuItem.Click += MenueFileNew_Click;
            //
            // neuMitVorlageToolStripMenuItem
            //
            neuMitVorlageToolStripMenuItem.Name = "neuMitVorlageToolStripMenuItem";
            resources.ApplyResources(neuMitVorlageToolStripMenuItem, "neuMitVorlageToolStripMenuItem");
            neuMitVorlageToolStripMenuItem.Click += NeuMitVorlageToolStripMenuItemClick;
            //
            // toolStripSeparator1
            //
            toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(toolStripSeparator1, "toolStripSeparator1");
            //
            // oeffnenToolStripMenuItem
            //
            oeffnenToolStripMenuItem.Image = Images.projekt_oeffnen;
            oeffnenToolStripMenuItem.Name = "oeffnenToolStripMenuItem";
            resources.ApplyResources(oeffnenToolStripMenuItem, "oeffnenToolStripMenuItem");
            oeffnenToolStripMenuItem.Click += OeffnenToolStripMenuItemClick;
            //
            // vorlageOeffnenToolStripMenuItem
            //
            vorlageOeffnenToolStripMenuItem.Name = "vorlageOeffnenToolStripMenuItem";
            resources.ApplyResources(vorlageOeffnenToolStripMenuItem, "vorlageOeffnenToolStripMenuItem");
            vorlageOeffnenToolStripMenuItem.Click += VorlageOeffnenToolStripMenuItemClick;
            //
            // importPvsolToolStripMenuItem
            //
            importPvsolToolStripMenuItem.Name = "importPvsolToolStripMenuItem";
            resources.ApplyResources(importPvsolToolStripMenuItem, "importPvsolToolStripMenuItem");
            importPvsolToolStripMenuItem.Click += ImportPvsolToolStripMenuItemClick;
            //
            // toolStripSeparator2
            //
            toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(toolStripSeparator2, "toolStripSeparator2");
            //
            // speichernToolStripMenuItem
            //
            speichernToolStripMenuItem.Image = Images.speichern;
            speichernToolStripMenuItem.Name = "speichernToolStripMenuItem";
            resources.ApplyResources(speichernToolStripMenuItem, "speichernToolStripMenuItem");
            speichernToolStripMenuItem.Click += ToolStripMenuItemSave_Click;
            //
            // speichernUnterToolStripMenuItem
            //
            speichernUnterToolStripMenuItem.Name = "speichernUnterToolStripMenuItem";
            resources.ApplyResources(speichernUnterToolStripMenuItem, "speichernUnterToolStripMenuItem");
            speichernUnterToolStripMenuItem.Click += ToolStripMenuItemSaveAs_Click;
            //
            // vorlageSpeichernToolStripMenuItem
            //
            vorlageSpeichernToolStripMenuItem.Name = "vorlageSpeichernToolStripMenuItem";
            resources.ApplyResources(vorlageSpeichernToolStripMenuItem, "vorlageSpeichernToolStripMenuItem");
            vorlageSpeichernToolStripMenuItem.Click += VorlageSpeichernToolStripMenuItemClick;
            //
            // toolStripSeparator3
            //
            toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(toolStripSeparator3, "toolStripSeparator3");
            //
            // beendenToolStripMenuItem
            //
            beendenToolStripMenuItem.Name = "beendenToolStripMenuItem";
            resources.ApplyResources(beendenToolStripMenuItem, "beendenToolStripMenuItem");
            beendenToolStripMenuItem.Click += BeendenToolStripMenuItemClick;
            //
            // datenbankToolStripMenuItem
            //
            datenbankToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[]
            {
                favoritenToolStripMenuItem,
                toolStripSeparator4,
                batterieToolStripMenuItem,
                umRichterToolStripMenuItem,
                bezugstarifeToolStripMenuItem,
                ladereglerToolStripMenuItem,
                generatorToolStripMenuItem,
                lastgangToolStripMenuItem,
                einzelmodulToolStripMenuItem,
                wechselrichterToolStripMenuItem,
                toolStripSeparator5,
                datenbankExportierenToolStripMenuItem1,
                datenbankImportierenToolStripMenuItem1
            });
            resources.ApplyResources(datenbankToolStripMenuItem, "datenbankToolStripMenuItem");
            datenbankToolStripMenuItem.Name = "datenbankToolStripMenuItem";
            //
            // favoritenToolStripMenuItem
            //
            favoritenToolStripMenuItem.Name = "favoritenToolStripMenuItem";
            resources.ApplyResources(favoritenToolStripMenuItem, "favoritenToolStripMenuItem");
            favoritenToolStripMenuItem.Click += FavoritenToolStripMenuItemClick;
            //
            // toolStripSeparator4
            //
            toolStripSeparator4.Name = "toolStripSeparator4";
            resources.ApplyResources(toolStripSeparator4, "toolStripSeparator4");
            //
            // batterieToolStripMenuItem
            //
            batterieToolStripMenuItem.Name = "batterieToolStripMenuItem";
            resources.ApplyResources(batterieToolStripMenuItem, "batterieToolStripMenuItem");
            batterieToolStripMenuItem.Click += BatteryToolStripMenuItemClick;
            //
            // umRichterToolStripMenuItem
            //
            umRichterToolStripMenuItem.Name = "umRichterToolStripMenuItem";
            resources.ApplyResources(umRichterToolStripMenuItem, "umRichterToolStripMenuItem");
            umRichterToolStripMenuItem.Click += InvertertypToolStripMenuItem1Click;
            //
            // bezugstarifeToolStripMenuItem
            //
            bezugstarifeToolStripMenuItem.Name = "bezugstarifeToolStripMenuItem";
            resources.ApplyResources(bezugstarifeToolStripMenuItem, "bezugstarifeToolStripMenuItem");
            bezugstarifeToolStripMenuItem.Click += BezugstarifeToolStripMenuItemClick;
            //
            // ladereglerToolStripMenuItem
            //
            ladereglerToolStripMenuItem.Name = "ladereglerToolStripMenuItem";
            resources.ApplyResources(ladereglerToolStripMenuItem, "ladereglerToolStripMenuItem");
            ladereglerToolStripMenuItem.Click += LadereglerToolStripMenuItemClick;
            //
            // generatorToolStripMenuItem
            //
            generatorToolStripMenuItem.Name = "generatorToolStripMenuItem";
            resources.ApplyResources(generatorToolStripMenuItem, "generatorToolStripMenuItem");
            generatorToolStripMenuItem.Click += ModulToolStripMenuItemClick;
            //
            // lastgangToolStripMenuItem
            //
            lastgangToolStripMenuItem.Name = "lastgangToolStripMenuItem";
            resources.ApplyResources(lastgangToolStripMenuItem, "lastgangToolStripMenuItem");
            lastgangToolStripMenuItem.Click += LastgangToolStripMenuItemClick;
            //
            // einzelmodulToolStripMenuItem
            //
            einzelmodulToolStripMenuItem.Name = "einzelmodulToolStripMenuItem";
            resources.ApplyResources(einzelmodulToolStripMenuItem, "einzelmodulToolStripMenuItem");
            einzelmodulToolStripMenuItem.Click += DirektEinzelmodulToolStripMenuItemClick;
            //
            // wechselrichterToolStripMenuItem
            //
            wechselrichterToolStripMenuItem.Name = "wechselrichterToolStripMenuItem";
            resources.ApplyResources(wechselrichterToolStripMenuItem, "wechselrichterToolStripMenuItem");
            wechselrichterToolStripMenuItem.Click += InvertergridToolStripMenuItemClick;
            //
            // toolStripSeparator5
            //
            toolStripSeparator5.Name = "toolStripSeparator5";
            resources.ApplyResources(toolStripSeparator5, "toolStripSeparator5");
            //
            // datenbankExportierenToolStripMenuItem1
            //
            datenbankExportierenToolStripMenuItem1.Name = "datenbankExportierenToolStripMenuItem1";
            resources.ApplyResources(datenbankExportierenToolStripMenuItem1, "datenbankExportierenToolStripMenuItem1");
            datenbankExportierenToolStripMenuItem1.Click += DatenbankExportierenToolStripMenuItem1Click;
            //
            // datenbankImportierenToolStripMenuItem1
            //
            datenbankImportierenToolStripMenuItem1.Name = "datenbankImportierenToolStripMenuItem1";
            resources.ApplyResources(datenbankImportierenToolStripMenuItem1, "datenbankImportierenToolStripMenuItem1");
            datenbankImportierenToolStripMenuItem1.Click += DatenbankImportierenToolStripMenuItem1Click;
            //
            // einstellungenToolStripMenuItem
            //
            einstellungenToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[]
            {
                benutzerdatenToolStripMenuItem,
                programmEinstellungenToolStripMenuItem,
                regionaleEinstellungenToolStripMenuItem,
                resetToolStripMenuItem
            });
            resources.ApplyResources(einstellungenToolStripMenuItem, "einstellungenToolStripMenuItem");
            einstellungenToolStripMenuItem.Name = "einstellungenToolStripMenuItem";
            //
            // benutzerdatenToolStripMenuItem
            //
            benutzerdatenToolStripMenuItem.Name = "benutzerdatenToolStripMenuItem";
            resources.ApplyResources(benutzerdatenToolStripMenuItem, "benutzerdatenToolStripMenuItem");
            benutzerdatenToolStripMenuItem.Click += SettingsUserDataToolStripMenuItemClick;
            //
            // programmEinstellungenToolStripMenuItem
            //
            programmEinstellungenToolStripMenuItem.Name = "programmEinstellungenToolStripMenuItem";
            resources.ApplyResources(programmEinstellungenToolStripMenuItem, "programmEinstellungenToolStripMenuItem");
            programmEinstellungenToolStripMenuItem.Click += SettingsProgramToolStripMenuItemClick;
            //
            // regionaleEinstellungenToolStripMenuItem
            //
            regionaleEinstellungenToolStripMenuItem.Name = "regionaleEinstellungenToolStripMenuItem";
            resources.ApplyResources(regionaleEinstellungenToolStripMenuItem, "regionaleEinstellungenToolStripMenuItem");
            regionaleEinstellungenToolStripMenuItem.Click += RegionaleEinstellungenToolStripMenuItemClick;
            //
            // resetToolStripMenuItem
            //
            resetToolStripMenuItem.Name = "resetToolStripMenuItem";
            resources.ApplyResources(resetToolStripMenuItem, "resetToolStripMenuItem");
            resetToolStripMenuItem.Click += ResetToolStripMenuItemClick;
            //
            // languageToolStripMenuItem
            //
            resources.ApplyResources(languageToolStripMenuItem, "languageToolStripMenuItem");
            languageToolStripMenuItem.Name = "languageToolStripMenuItem";
            //
            // hilfeMenueToolStripMenuItem
            //
            hilfeMenueToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[]
            {
                hilfeToolStripMenuItem,
                handbuchToolStripMenuItem,
                toolStripSeparator6,
                updateToolStripMenuItem,
                webseiteToolStripMenuItem,
                bestellenToolStripMenuItem,
                toolStripSeparator7,
                lizenzmanagerToolStripMenuItem,
                ueberToolStripMenuItem,
                YearlyEnergyChartToolStripMenuItem
            });
            resources.ApplyResources(hilfeMenueToolStripMenuItem, "hilfeMenueToolStripMenuItem");
            hilfeMenueToolStripMenuItem.Name = "hilfeMenueToolStripMenuItem";
            //
            // hilfeToolStripMenuItem
            //
            hilfeToolStripMenuItem.Name = "hilfeToolStripMenuItem";
            resources.ApplyResources(hilfeToolStripMenuItem, "hilfeToolStripMenuItem");
            hilfeToolStripMenuItem.Click += HilfeToolStripMenuItemClick;
            //
            // handbuchToolStripMenuItem
            //
            handbuchToolStripMenuItem.Name = "handbuchToolStripMenuItem";
            resources.ApplyResources(handbuchToolStripMenuItem, "handbuchToolStripMenuItem");
            handbuchToolStripMenuItem.Click += HandbuchToolStripMenuItemClick;
            //
            // toolStripSeparator6
            //
            toolStripSeparator6.Name = "toolStripSeparator6";
            resources.ApplyResources(toolStripSeparator6, "toolStripSeparator6");
            //
            // updateToolStripMenuItem
            //
            updateToolStripMenuItem.Name = "updateToolStripMenuItem";
            resources.ApplyResources(updateToolStripMenuItem, "updateToolStripMenuItem");
            updateToolStripMenuItem.Click += UpdateToolStripMenuItemClick;
            //
            // webseiteToolStripMenuItem
            //
            webseiteToolStripMenuItem.Name = "webseiteToolStripMenuItem";
            resources.ApplyResources(webseiteToolStripMenuItem, "webseiteToolStripMenuItem");
            webseiteToolStripMenuItem.Click += WebseiteToolStripMenuItemClick;
            //
            // bestellenToolStripMenuItem
            //
            bestellenToolStripMenuItem.DropDownItems.AddRange(new ToolStripItem[]
            {
                bestellSeiteToolStripMenuItem,
                bestellscheineToolStripMenuItem,
                herstellerSeiteToolStripMenuItem
            });
            bestellenToolStripMenuItem.Name = "bestellenToolStripMenuItem";
            resources.ApplyResources(bestellenToolStripMenuItem, "bestellenToolStripMenuItem");
            //
            // bestellSeiteToolStripMenuItem
            //
            bestellSeiteToolStripMenuItem.Name = "bestellSeiteToolStripMenuItem";
            resources.ApplyResources(bestellSeiteToolStripMenuItem, "bestellSeiteToolStripMenuItem");
            bestellSeiteToolStripMenuItem.Click += BestellSeiteToolStripMenuItemClick;
            //
            // bestellscheineToolStripMenuItem
            //
            bestellscheineToolStripMenuItem.Name = "bestellscheineToolStripMenuItem";
            resources.ApplyResources(bestellscheineToolStripMenuItem, "bestellscheineToolStripMenuItem");
            bestellscheineToolStripMenuItem.Click += BestellscheineToolStripMenuItemClick;
            //
            // herstellerSeiteToolStripMenuItem
            //
            herstellerSeiteToolStripMenuItem.Name = "herstellerSeiteToolStripMenuItem";
            resources.ApplyResources(herstellerSeiteToolStripMenuItem, "herstellerSeiteToolStripMenuItem");
            herstellerSeiteToolStripMenuItem.Click += HerstellerSeiteToolStripMenuItemClick;
            //
            // toolStripSeparator7
            //
            toolStripSeparator7.Name = "toolStripSeparator7";
            resources.ApplyResources(toolStripSeparator7, "toolStripSeparator7");
            //
            // lizenzmanagerToolStripMenuItem
            //
            lizenzmanagerToolStripMenuItem.Name = "lizenzmanagerToolStripMenuItem";
            resources.ApplyResources(lizenzmanagerToolStripMenuItem, "lizenzmanagerToolStripMenuItem");
            lizenzmanagerToolStripMenuItem.Click += FirmaEintragenToolStripMenuItemClick;
            //
            // ueberToolStripMenuItem
            //
            ueberToolStripMenuItem.Name = "ueberToolStripMenuItem";
            resources.ApplyResources(ueberToolStripMenuItem, "ueberToolStripMenuItem");
            ueberToolStripMenuItem.Click += UeberToolStripMenuItemClick;
            //
            // YearlyEnergyChartToolStripMenuItem
            //
            YearlyEnergyChartToolStripMenuItem.Name = "YearlyEnergyChartToolStripMenuItem";
            resources.ApplyResources(YearlyEnergyChartToolStripMenuItem, "YearlyEnergyChartToolStripMenuItem");
            YearlyEnergyChartToolStripMenuItem.Click += YearlyEnergyChartToolStripMenuItemClick;
            //
            // FormMain
            //
            AllowDrop = true;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Dpi;
            Controls.Add(PnNavigation);
            Controls.Add(tableLayoutPanelMain);
            Controls.Add(MenueStrip);
            ForeColor = SystemColors.ControlText;
            KeyPreview = true;
            Name = "FormMain";
            TransparencyKey = Color.FromArgb(64, 64, 0);
            FormClosing += MainForm_FormClosing;
            SizeChanged += MainForm_SizeChanged;
            DragDrop += MainForm_DragDrop;
            DragEnter += MainForm_DragEnter;
            HelpRequested += HilfeToolStripMenuItemClick;
            KeyDown += MainForm_KeyDown;
            tableLayoutPanelMain.ResumeLayout(false);
            panelMain.ResumeLayout(false);
            MenueStrip.ResumeLayout(false);
            MenueStrip.PerformLayout();
            ((ISupportInitialize)bindingSource).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        #endregion
    }
}
