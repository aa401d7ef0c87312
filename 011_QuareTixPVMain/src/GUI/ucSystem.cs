/*
 * Shows and edits the system settings of a PV project on one page: the project type, the weather
 * (meteo) data file, the AC grid summary and the 3D planning switch. LoadPage creates the
 * countries presenter and then calls Init. Init reads the shared ModelClass instance, fills the
 * project-type combo box through InitLayout, shows the meteo and grid values and creates the meteo
 * fast-selection presenter. The weather button, the fast-selection panel and the demo climate
 * callback all lead to LoadMeteoFile, which updates the meteo model, the labels and the
 * dimensioning results. Toggling 3D first passes through HandleCheckedChangedWith3DObjects; then
 * the combo box is refiltered and the selected project type is applied again.
 */
using System;
using System.IO;
using System.Collections.Generic;      // for List<>
using System.Drawing;
using System.Windows.Forms;
using System.Linq;

using Infragistics.Win.Misc;
using QuareTix.Common;
using QuareTix.PV.Contracts;

using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.WorkflowManager;
using QuareTix.PV.Serialization;
using QuareTix.PV.Main.Visual3D;

using Location = QuareTix.MeteoSyn.Location;
using QuareTix.PV.Main.Project;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// The windows GUI view of the system type panel
    /// </summary>
    public class ucSystem : Page
    {
        // Daten des Systems
        SystemTypeInfo m_data;

        // ist true wenn Meteo-syn auswählen geöffnet wird
        bool _meteoSynInUse = false;

        /// <summary>
        /// Source of the available project types and of the current one. It is created in Init, so
        /// InitLayout and OnProjectTypeSelected depend on Init having run first.
        /// </summary>
        ProjectTypeWorkflow workflow;

        // Model Meteo
        MeteoModel m_clsMeteoModel;

        /// <summary>
        /// Project types shown in the combo box. InitLayout filters them to either the 3D or the
        /// non-3D types and sets this list as the combo box DataSource.
        /// </summary>
        List<ProjectType> _projectTypesInGui = new List<ProjectType>();

        // Flag ob Projekttyp geändert wurde
        bool _changedProjectType;

        // presenter für die gefilterte Liste der Länder und Zeitzonen
        CountriesPresenter _clsCountriesPresenter;

        /// <summary>
        /// Kept so that LoadMeteoFile can move the fast-selection panel to whichever file ends up
        /// loaded.
        /// </summary>
        MeteoFastSelectionPresenter _meteoFastSelectionPresenter;

        public ucSystem(string caption)
            : base(caption)
        {
            InitializeComponent();
        }

        public override void LoadPage()
        {
            base.LoadPage();

            // When the 3D feature is off, the 3D group box is hidden and its table row collapses
            // to height 0, so the other rows close up. With the feature on, the row gets height
            // 77.
            m_panel3d.Visible = ProgramConfiguration.FeatureSettings.Inst.With3d;
            int row = tableLayoutPanel1.GetRow(m_panel3d);
            tableLayoutPanel1.RowStyles[row].Height = ProgramConfiguration.FeatureSettings.Inst.With3d ? 77 : 0;
            panel4.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            panel5.BackColor = ColorsPV.Instance.BottomPanelsBordersToolBars;
            ultraPictureBoxProjectType.BorderStyle =Infragistics.Win.UIElementBorderStyle.None;
            btnMeteo.Image = Images.meteosyn;
            button1.Image = Images.netz_strommast;
            // Must exist before Init runs, because DisplayMeteoInGui looks up the country through
            // it.
            _clsCountriesPresenter = new CountriesPresenter();

            Init();
        }

        /// <summary>
        /// Callback for a demo climate picked in the fast-selection panel, and a null location is
        /// ignored. After loading, the database is initialized and collected errors are sent, as
        /// after the weather button.
        /// </summary>
        private void OnDemoClimateSelected(Location location)
        {
            if (location == null)
                return;

            LoadMeteoFile(location.FileName);

            DbInitializer.GetInstance().InitializeDB();
            ErrorController.Instance.CollectErrorsAndSend();
        }

        /// <summary>
        /// Callback given to the fast-selection panel for opening the weather data dialog. It
        /// follows the same steps as OnWeatherDataButtonClick and returns Guid.Empty on every path,
        /// including when a dialog is already open. _meteoSynInUse blocks a second entry, and
        /// btnMeteo stays disabled while the dialog runs.
        /// </summary>
        private Guid __MeteoSynClick()
        {
            if (_meteoSynInUse)
                return Guid.Empty;
            else
                _meteoSynInUse = true;

            this.btnMeteo.Enabled = false;
            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                string asolFile;
                // ShowMeteoSyn receives the currently loaded file. Its return value reports
                // whether a file came back in asolFile, and only then is that file loaded.
                bool bSuccess = new MeteoSynPresenter().ShowMeteoSyn( m_clsMeteoModel.GetMeteoFile, out asolFile);
                if (bSuccess)
                {
                    LoadMeteoFile(asolFile);
                }
                else
                {
                    lblMeteoData.Text = Properties.Resources.RS_KlimadatenKonntenNichtGefundenWerden;
                }
            }
            finally
            {
                // The finally block restores the cursor even if the dialog or the load throws.
                Cursor.Current = Cursors.Default;
            }

            DbInitializer.GetInstance().InitializeDB();
            ErrorController.Instance.CollectErrorsAndSend();
            _meteoSynInUse = false;
            this.btnMeteo.Enabled = true;
            return Guid.Empty;
        }

        /// <summary>
        /// Set by the owner of the page and invoked when a new project type is chosen. Until it is
        /// set, OnProjectTypeSelected ignores every selection change.
        /// </summary>
        public NewProjectPagesEvent MakeNewProjectPages { private get; set; }

        private void InitLayout(bool layoutWith3d)
        {
            // Set while the DataSource and the selection are replaced, because both fire
            // SelectedIndexChanged. OnProjectTypeSelected returns early while the flag is true, so
            // refiltering does not rebuild the project pages.
            _changedProjectType = true;
       
            if (layoutWith3d)
            {
                // A type counts as 3D when its upper-cased SystemType Id contains
                // Constants.SpecialSign3D. The else branch keeps the complement, so every type
                // lands in exactly one of the two lists.
                _projectTypesInGui = workflow.GetProjectTypes().Where(a => a.SystemType.Id.ToUpper().Contains(Constants.SpecialSign3D)).Select(a => a).ToList();
            }
            else
            {
                _projectTypesInGui = workflow.GetProjectTypes().Where(a => !a.SystemType.Id.ToUpper().Contains(Constants.SpecialSign3D)).Select(p => p).ToList();
            }

            // The index is read before the DataSource changes, so it refers to the previous list.
            int oldItem = comboBoxSystemTyp.SelectedIndex;
            // Combobox
            comboBoxSystemTyp.DataSource = _projectTypesInGui;

            ProjectType previousType = workflow.GetCurrentProjectType();
            // The current project type stays selected if it is in the new list. Otherwise the old
            // index is kept but clamped to the new list: old index 4 with 3 entries becomes 2, and
            // an old index of -1 stays -1.
            if (_projectTypesInGui.Contains(previousType))
            {
                comboBoxSystemTyp.SelectedItem = previousType;
            }
            else
            {
                comboBoxSystemTyp.SelectedIndex = Math.Min(oldItem, _projectTypesInGui.Count - 1);
            }

            _changedProjectType = false;
        }

        private void Init()
        {
            // The page works directly on the meteo model and system data held by
            // ModelClass.Instance.
            m_clsMeteoModel = ModelClass.Instance.Meteo;
            m_data = ModelClass.Instance.SystemData;
            // The checkbox starts from the stored Has3D flag, and InitLayout filters the project
            // types by that same state.
            checkBox1.Checked = m_data.Has3D;

            workflow = new ProjectTypeWorkflow(ProgramConfiguration.FeatureSettings.Inst);
            GuiSystemTypes();
            InitLayout(checkBox1.Checked);
            // Shows the schema image of the current project type.
            LoadProjectType(workflow.GetCurrentProjectType().SystemType.SchemaPath);

            DisplayMeteoInGui();
            // Binds the weather group box caption to the Caption property of the meteo model's GUI
            // value.
            SetOrResetDataBinding(ultraGroupBoxWeather,
                new System.Windows.Forms.Binding("Text", this.m_clsMeteoModel.GetMeteoValueForGui, "Caption"));

            this.linkLabelMeteoParameter.Visible = ProgramConfiguration.FeatureSettings.Inst.WithMeteoParameter;
            
            var dbLoader = new PVDBViewLoader();
            // The presenter receives the host panel, the weather-dialog callback, the demo-climate
            // callback and the current meteo file.
            _meteoFastSelectionPresenter = dbLoader.MeteoFastSelection(
                 panelMeteoFastSelection,
                 __MeteoSynClick,
                 OnDemoClimateSelected,
                 m_clsMeteoModel.GetMeteoFile);
            
            ErrorController.Instance.CollectErrorsAndSend();
        }
       
        /// <summary>
        /// Switches off the power optimizers of all inverter connections when the system is planned without 3D
        /// </summary>
        private void RemoveAllStringsInGUI()
        {
            // Runs only for 2D planning; with 3D active the optimizer flags are left untouched.
            if (!ModelClass.Instance.SystemData.Has3D)
            {
                // Verschaltungen is walked as a list of lists, and each WrObj in every inner list
                // gets HasLeistungsoptimierer cleared.
                for (int i = 0; i < ModelClass.Instance.InverterData.Verschaltungen.Count; i++)
                {
                    for (int j = 0; j < ModelClass.Instance.InverterData.Verschaltungen[i].Count; j++)
                    {
                        WrObj wrObject = ModelClass.Instance.InverterData.Verschaltungen[i][j];
                        wrObject.HasLeistungsoptimierer = false;
                    }
                }
            }
        }

        private void OnProjectTypeSelected(object sender, EventArgs e)
        {
            // Three guards leave the model unchanged: no selection, a selection change made by
            // InitLayout, or no page-building delegate yet.
            if(comboBoxSystemTyp.SelectedItem == null)
            {
                return;
            }

            if (_changedProjectType)
            {
                return;
            }

            if (this.MakeNewProjectPages == null)
            {
                return;
            }

            var _currentProjectType = comboBoxSystemTyp.SelectedItem as ProjectType;

            m_data.ID = _currentProjectType.SystemType.Id;
            m_data.WithFinancialAnalysis = _currentProjectType.WithFinancialAnalysis;

            // EcononmyID is written only when the type has a financial analysis; otherwise the
            // previous value stays.
            if (_currentProjectType.WithFinancialAnalysis)
            {
                m_data.EcononmyID = _currentProjectType.FinancialAnalysisType.ID;
            }

            // The pages are rebuilt after m_data holds the new ID. The schema image, the status
            // and the error report follow.
            MakeNewProjectPages();
            LoadProjectType(_currentProjectType.SystemType.SchemaPath);
            StatusInterface.UpdateStatus();
            ErrorController.Instance.CollectErrorsAndSend();
        }
        
        private void LoadMeteoFile(string filenameMeteo)
        {
            // Asking for the file that is already set does nothing, not even open the demo climate
            // dialog.
            if (m_clsMeteoModel.GetMeteoFile == filenameMeteo)
                return;

            // The default meteo file is offered to the dialog as a pair of its file name and its
            // display name from MeteoSynPresenter.
            var containsMeteo = new KeyValuePair<string, string>(Path.GetFileName(ProgramConfiguration.ConfigInfo.MeteoDefaultPath), new MeteoSynPresenter().GetMeteoName( ProgramConfiguration.ConfigInfo.MeteoDefaultPath));
            // The dialog returns the file to load, which may differ from the one passed in. It can
            // also return null, and then nothing is loaded.
            filenameMeteo = new KsViewLoader(ProgramConfiguration.ProgramInfo.DomainPv).ShowDemoClimateDlg(filenameMeteo, Path.GetDirectoryName(ProgramConfiguration.ConfigInfo.MeteoDefaultPath), containsMeteo);

            // The fast selection panel is synced to the file the dialog returned. When it is
            // null, the panel goes back to the file that is currently loaded. The presenter is
            // not yet assigned while its own first selection comes in.
            if (filenameMeteo == null)
            {
                _meteoFastSelectionPresenter?.SelectLocation(m_clsMeteoModel.GetMeteoFile);
            }
            else
            {
                _meteoFastSelectionPresenter?.SelectLocation(filenameMeteo);
            }

            if (filenameMeteo == null)
                return;

            // The new file is stored before the labels are refreshed, since DisplayMeteoInGui
            // reads every value from the meteo model.
            m_clsMeteoModel.SetMeteoFile(filenameMeteo);
            
            DisplayMeteoInGui();
            
            // Now redimension  Ausrichtung (nur wenn ein Modul verwendet wird)           
            if (!Visual3DController.EmptyProjectAnd3D)
            {
                // Recalculation runs unless Visual3DController.EmptyProjectAnd3D is set. The NEC
                // temperatures are computed after the dimensioning factor.
                DimensionierungsfaktorBerechnen.Recalculate();
                NECTemperaturesReader.CalculateNecTemperatures();
            }
            ErrorController.Instance.CollectErrorsAndSend();

            UpdateStatus();
        }

        private void DisplayMeteoInGui()
        {
            // The country name comes from the translated list, matched by ISO code against the
            // model's upper-cased MeteoLand. Find returns null when no code matches, so the meteo
            // country has to be in this list for the country label.
            List<ICountry> vectorCountries = _clsCountriesPresenter.GetTranslatedCountries();

            ICountry pLand = vectorCountries.Find(a => a.IsoCode == m_clsMeteoModel.MeteoLand.ToUpper());

            lblMeteoData.Text = m_clsMeteoModel.MeteoName;

            lblCountry.Text = pLand.Name;
            lblLatitude.Text = m_clsMeteoModel.TextLatitude();
            lblLongitude.Text = m_clsMeteoModel.TextLongitude();
            lblTimezone.Text = m_clsMeteoModel.TextZeitzone();
            lblMeteoSummerAmbient.Text = m_clsMeteoModel.MeteoGm;
            lblMeteoWinterAmbient.Text = m_clsMeteoModel.MeteoTm;
            lblMeteoPeriod.Text = m_clsMeteoModel.MeteoZeitraum;
         }

        private void GuiSystemTypes()
        {
            ultraGroupBoxAcNetz.Text = Resources.RS_AC_Netz;

            var acNetz = ModelClass.Instance.ACNetz;
            bool hasCable = ModelClass.Instance.SystemData.HasCable;

            lblU.Text = acNetz.NetzSpannung.ValueAndUnit;
            lblPhasen.Text = acNetz.TextPhasen();
            // The displacement factor is rounded to two decimals, so 0.9512 shows as 0.95.
            lblCosPhi.Text = acNetz.Verschiebefaktor.Value.Round(2).ToString();

            var hasAbregelung = ProgramConfiguration.FeatureSettings.Inst.WithEinspeiseAbregelung;
            // The label and the value follow the same choice. With feed-in curtailment on, its
            // text is shown. Otherwise, with a cable, both stay empty. Otherwise the total line
            // loss at STC is shown with two decimals and its unit.
            lblNetzverluste.Text = hasAbregelung ? Resources.RS_EinspeiseAbregelung : hasCable ? String.Empty : Resources.RS_LeitungsverlustBeiSTC;
            lblNetzverlusteValue.Text = hasAbregelung 
                ? acNetz.TextAbregelung()
                : hasCable ? String.Empty : acNetz.Gesamtverlust.ValueGuiRounded(2) + " " + acNetz.Gesamtverlust.UnitText;
        }

        private void LoadProjectType(string path)
        {
            // A missing path leaves the previous image in place.
            if (!System.IO.File.Exists(path))
                return;

            // The old bitmap is disposed before it is replaced. This releases its GDI+ resources
            // and the file that Image.FromFile keeps open.
            if ((ultraPictureBoxProjectType.Image != null))
            {
                (ultraPictureBoxProjectType.Image as System.Drawing.Bitmap).Dispose();
                ultraPictureBoxProjectType.Image = null;
            }

            ultraPictureBoxProjectType.Image = Image.FromFile(path);
        }

        /// <summary>
        /// Handler of btnMeteo, with the same steps as __MeteoSynClick but no return value.
        /// </summary>
        private void OnWeatherDataButtonClick(object sender, EventArgs e)
        {
            // Returns at once while a weather dialog is already open from either entry point.
            if (_meteoSynInUse) return;
            _meteoSynInUse = true;
            this.btnMeteo.Enabled = false;
            try
            {
                Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
                string asolFile;
                bool bSuccess = new MeteoSynPresenter().ShowMeteoSyn(m_clsMeteoModel.GetMeteoFile, out asolFile);
                if (bSuccess)
                {
                    LoadMeteoFile(asolFile);
                }
                else
                {
                    lblMeteoData.Text = Properties.Resources.RS_KlimadatenKonntenNichtGefundenWerden;
                }
            }
            finally
            {
                Cursor.Current = Cursors.Default;
            }
            DbInitializer.GetInstance().InitializeDB();
            ErrorController.Instance.CollectErrorsAndSend();
            _meteoSynInUse = false;
            this.btnMeteo.Enabled = true;
        }
        private void OnMeteoSelectionDataButtonClick(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The using block disposes the dialog, and dimensioning is recalculated only on OK.
            using (var forma = new FormVerlusteMeteo())
            {
                if (DialogResult.OK == forma.ShowDialog())
                {
                    DimensionierungsfaktorBerechnen.Recalculate();
                }
            }
        }

        private void OnAcNetzButtonClick(object sender, EventArgs e)
        {
            using (var frmACNetz = new FormACNetz())
            {
                // On OK the grid labels are rebuilt from the model and the status is refreshed.
                if (DialogResult.OK == frmACNetz.ShowDialog())
                {
                    GuiSystemTypes();
                    UpdateStatus();
                }
            }
        }

        private void OnInverter3DCheckedChanged(object sender, EventArgs e)
        {
            var checkBox = sender as CheckBox;
            // This handler is wired to Click, not CheckedChanged. Calls arriving while the
            // checkbox lacks focus are ignored, so only a user click goes on.
            if (checkBox.Focused == false) return;

            this.Cursor = ColorsPV.Instance.GardazoWaitCursor;
            bool oldcheckBoxValue = this.checkBox1.Checked;
            // The handler may reject the change. Example: in a 2D project the user clicks, so
            // Checked becomes true; the warning is answered No, so the result is false. Checked is
            // then set back to false and nothing else runs.
            bool newcheckBoxValue = this.HandleCheckedChangedWith3DObjects(this.checkBox1.Checked);
            if (oldcheckBoxValue != newcheckBoxValue)
            {
                this.checkBox1.Checked = newcheckBoxValue;
                this.Cursor = Cursors.Default;
                return;
            }

            // Order matters here. The combo box is refiltered for the new mode and the results are
            // recalculated. Then OnProjectTypeSelected applies the type now selected, which works
            // because InitLayout has already cleared _changedProjectType.
            InitLayout(this.checkBox1.Checked);
            DimensionierungsfaktorBerechnen.Recalculate();
            NECTemperaturesReader.CalculateNecTemperatures();
            OnProjectTypeSelected(null, null);
            RemoveAllStringsInGUI();
            this.Cursor = Cursors.Default;
            // Turning 3D off clears ModelStringWithoutShadow in the simulation results.
            if (newcheckBoxValue == false)
            {
                ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow = string.Empty;
            }
        }

        /// <summary>
        /// Returns the checkbox state to keep: criteria itself, or its opposite when the switch to
        /// 3D is declined. Nothing happens when criteria already equals m_data.Has3D.
        /// </summary>
        private bool HandleCheckedChangedWith3DObjects(bool criteria)
        {
            var result = criteria;
            if (m_data.Has3D != criteria)
            {
                // Leaving 3D works in one of two ways. An empty 3D project gets a new module area
                // with the default roof and a new connection for that area. Otherwise every module
                // area gets the default 2D roof.
                if (m_data.Has3D)
                {
                    if (Visual3DController.EmptyProjectAnd3D)
                    {
                        Guid moduleAreaId = ModelClass.Instance.PVModule.NewFlaeche(new DefaultRoofReader(string.Empty).GetDefaultUgg());
                        ModelClass.Instance.InverterData.Verschaltungen.New(moduleAreaId);
                    }
                    else
                    {
                        SetDefaualtUggIn2D();
                    }
                }

                // m_data.Has3D is not changed between the two checks, so only one branch runs.
                // Entering 3D asks for confirmation, and Yes imports the 3D data through
                // Visual3DXmlReader.
                if (!m_data.Has3D)
                {
                    DialogResult dlgResult = MessageBox.Show(Resources.RS_PlanungVerwerfenZu3DWechseln,Resources.RS_Warnung, MessageBoxButtons.YesNo, MessageBoxIcon.Warning);

                    if (dlgResult == DialogResult.No)
                    {
                        result = !criteria;
                    }
                    else
                    {
                        // also here it is mutable State Change! 
                        new Visual3DXmlReader().Read3DAndImportToPVSOL();
                    }
                }
            }
            return result;
        }

        private static void SetDefaualtUggIn2D()
        {
            // The default roof is read once and then assigned to every module area in Modulfelder.
            QuareTix.PV.Serialization.Roof2D roof2D = new DefaultRoofReader(string.Empty).GetDefaultUgg();
            foreach (ModuleArea oModulfeld in ModelClass.Instance.PVModule.Modulfelder)
                oModulfeld.Roof2D = roof2D;
        }

        /// <summary>
        /// Disposes the designer components when called through Dispose, then defers to the base
        /// class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucSystem));
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.btnMeteo = new System.Windows.Forms.Button();
            this.lblMeteoData = new System.Windows.Forms.Label();
            this.ultraPictureBoxProjectType = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.comboBoxSystemTyp = new System.Windows.Forms.ComboBox();
            this.projectTypeBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.systemTypeBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton2 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton3 = new System.Windows.Forms.ToolStripButton();
            this.toolStripButton4 = new System.Windows.Forms.ToolStripButton();
            this.financialAnalysisTypeBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.m_panel3d = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.ultraGroupBoxProjectType = new Infragistics.Win.Misc.UltraGroupBox();
            this.ultraGroupBoxWeather = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelWeather = new System.Windows.Forms.TableLayoutPanel();
            this.label16 = new System.Windows.Forms.Label();
            this.label26 = new System.Windows.Forms.Label();
            this.lblCountry = new System.Windows.Forms.Label();
            this.label28 = new System.Windows.Forms.Label();
            this.lblLatitude = new System.Windows.Forms.Label();
            this.label31 = new System.Windows.Forms.Label();
            this.lblLongitude = new System.Windows.Forms.Label();
            this.label34 = new System.Windows.Forms.Label();
            this.lblTimezone = new System.Windows.Forms.Label();
            this.label32 = new System.Windows.Forms.Label();
            this.lblMeteoSummerAmbient = new System.Windows.Forms.Label();
            this.label33 = new System.Windows.Forms.Label();
            this.lblMeteoWinterAmbient = new System.Windows.Forms.Label();
            this.label35 = new System.Windows.Forms.Label();
            this.lblMeteoPeriod = new System.Windows.Forms.Label();
            this.linkLabelMeteoParameter = new System.Windows.Forms.LinkLabel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panelMeteoFastSelection = new System.Windows.Forms.Panel();
            this.ultraGroupBoxAcNetz = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelAcNetz = new System.Windows.Forms.TableLayoutPanel();
            this.panel5 = new System.Windows.Forms.Panel();
            this.label3 = new System.Windows.Forms.Label();
            this.lblU = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.lblPhasen = new System.Windows.Forms.Label();
            this.label5 = new System.Windows.Forms.Label();
            this.lblCosPhi = new System.Windows.Forms.Label();
            this.lblNetzverluste = new System.Windows.Forms.Label();
            this.lblNetzverlusteValue = new System.Windows.Forms.Label();
            this.button1 = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.projectTypeBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.systemTypeBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.financialAnalysisTypeBindingSource)).BeginInit();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_panel3d)).BeginInit();
            this.m_panel3d.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxProjectType)).BeginInit();
            this.ultraGroupBoxProjectType.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxWeather)).BeginInit();
            this.ultraGroupBoxWeather.SuspendLayout();
            this.tableLayoutPanelWeather.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxAcNetz)).BeginInit();
            this.ultraGroupBoxAcNetz.SuspendLayout();
            this.tableLayoutPanelAcNetz.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // btnMeteo
            // 
            resources.ApplyResources(this.btnMeteo, "btnMeteo");
            this.btnMeteo.Name = "btnMeteo";
            this.btnMeteo.UseVisualStyleBackColor = true;
            this.btnMeteo.Click += new System.EventHandler(this.OnWeatherDataButtonClick);
            // 
            // lblMeteoData
            // 
            resources.ApplyResources(this.lblMeteoData, "lblMeteoData");
            this.lblMeteoData.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMeteoData.Name = "lblMeteoData";
            // 
            // ultraPictureBox1
            // 
            resources.ApplyResources(this.ultraPictureBoxProjectType, "ultraPictureBox1");
            this.ultraPictureBoxProjectType.BorderShadowColor = System.Drawing.Color.Empty;
            this.ultraPictureBoxProjectType.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraPictureBoxProjectType.Name = "ultraPictureBox1";
            // 
            // comboBoxSystemTyp
            // 
            this.comboBoxSystemTyp.DataSource = this.projectTypeBindingSource;
            this.comboBoxSystemTyp.DisplayMember = "DisplayName";
            this.comboBoxSystemTyp.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxSystemTyp, "comboBoxSystemTyp");
            this.comboBoxSystemTyp.Name = "comboBoxSystemTyp";
            this.comboBoxSystemTyp.SelectedIndexChanged += new System.EventHandler(this.OnProjectTypeSelected);
            // 
            // projectTypeBindingSource
            // 
            this.projectTypeBindingSource.DataSource = typeof(QuareTix.PV.Main.Project.ProjectType);
            // 
            // systemTypeBindingSource
            // 
            this.systemTypeBindingSource.DataSource = typeof(QuareTix.PV.Main.Project.SystemType);
            // 
            // toolStripButton1
            // 
            this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton1, "toolStripButton1");
            this.toolStripButton1.Name = "toolStripButton1";
            // 
            // toolStripButton2
            // 
            this.toolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton2, "toolStripButton2");
            this.toolStripButton2.Name = "toolStripButton2";
            // 
            // toolStripButton3
            // 
            this.toolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton3, "toolStripButton3");
            this.toolStripButton3.Name = "toolStripButton3";
            // 
            // toolStripButton4
            // 
            this.toolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButton4, "toolStripButton4");
            this.toolStripButton4.Name = "toolStripButton4";
            // 
            // financialAnalysisTypeBindingSource
            // 
            this.financialAnalysisTypeBindingSource.DataSource = typeof(QuareTix.PV.Main.Project.FinancialAnalysisType);
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.m_panel3d, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.ultraGroupBoxProjectType, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.ultraGroupBoxWeather, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.ultraGroupBoxAcNetz, 3, 2);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // m_panel3d
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.m_panel3d, 3);
            this.m_panel3d.Controls.Add(this.tableLayoutPanel3);
            resources.ApplyResources(this.m_panel3d, "m_panel3d");
            this.m_panel3d.Name = "m_panel3d";
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.checkBox1, 2, 0);
            this.tableLayoutPanel3.Controls.Add(this.pictureBox1, 1, 0);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.Click += new System.EventHandler(this.OnInverter3DCheckedChanged);
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // ultraGroupBoxProjectType
            // 
            this.tableLayoutPanel1.SetColumnSpan(this.ultraGroupBoxProjectType, 3);
            this.ultraGroupBoxProjectType.Controls.Add(this.ultraPictureBoxProjectType);
            this.ultraGroupBoxProjectType.Controls.Add(this.comboBoxSystemTyp);
            this.ultraGroupBoxProjectType.Controls.Add(this.btnMeteo);
            resources.ApplyResources(this.ultraGroupBoxProjectType, "ultraGroupBoxProjectType");
            this.ultraGroupBoxProjectType.Name = "ultraGroupBoxProjectType";
            // 
            // ultraGroupBoxWeather
            // 
            this.ultraGroupBoxWeather.Controls.Add(this.tableLayoutPanelWeather);
            resources.ApplyResources(this.ultraGroupBoxWeather, "ultraGroupBoxWeather");
            this.ultraGroupBoxWeather.Name = "ultraGroupBoxWeather";
            // 
            // tableLayoutPanelWeather
            // 
            resources.ApplyResources(this.tableLayoutPanelWeather, "tableLayoutPanelWeather");
            this.tableLayoutPanelWeather.Controls.Add(this.label16, 1, 3);
            this.tableLayoutPanelWeather.Controls.Add(this.lblMeteoData, 2, 3);
            this.tableLayoutPanelWeather.Controls.Add(this.label26, 1, 4);
            this.tableLayoutPanelWeather.Controls.Add(this.lblCountry, 2, 4);
            this.tableLayoutPanelWeather.Controls.Add(this.label28, 1, 5);
            this.tableLayoutPanelWeather.Controls.Add(this.lblLatitude, 2, 5);
            this.tableLayoutPanelWeather.Controls.Add(this.label31, 1, 6);
            this.tableLayoutPanelWeather.Controls.Add(this.lblLongitude, 2, 6);
            this.tableLayoutPanelWeather.Controls.Add(this.label34, 1, 7);
            this.tableLayoutPanelWeather.Controls.Add(this.lblTimezone, 2, 7);
            this.tableLayoutPanelWeather.Controls.Add(this.label32, 3, 3);
            this.tableLayoutPanelWeather.Controls.Add(this.lblMeteoSummerAmbient, 4, 3);
            this.tableLayoutPanelWeather.Controls.Add(this.label33, 3, 5);
            this.tableLayoutPanelWeather.Controls.Add(this.lblMeteoWinterAmbient, 4, 5);
            this.tableLayoutPanelWeather.Controls.Add(this.label35, 3, 7);
            this.tableLayoutPanelWeather.Controls.Add(this.lblMeteoPeriod, 4, 7);
            this.tableLayoutPanelWeather.Controls.Add(this.linkLabelMeteoParameter, 4, 8);
            this.tableLayoutPanelWeather.Controls.Add(this.panel4, 1, 1);
            this.tableLayoutPanelWeather.Controls.Add(this.panelMeteoFastSelection, 1, 0);
            this.tableLayoutPanelWeather.Name = "tableLayoutPanelWeather";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // label26
            // 
            resources.ApplyResources(this.label26, "label26");
            this.label26.Name = "label26";
            // 
            // lblCountry
            // 
            resources.ApplyResources(this.lblCountry, "lblCountry");
            this.lblCountry.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblCountry.Name = "lblCountry";
            // 
            // label28
            // 
            resources.ApplyResources(this.label28, "label28");
            this.label28.Name = "label28";
            // 
            // lblLatitude
            // 
            resources.ApplyResources(this.lblLatitude, "lblLatitude");
            this.lblLatitude.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblLatitude.Name = "lblLatitude";
            // 
            // label31
            // 
            resources.ApplyResources(this.label31, "label31");
            this.label31.Name = "label31";
            // 
            // lblLongitude
            // 
            resources.ApplyResources(this.lblLongitude, "lblLongitude");
            this.lblLongitude.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblLongitude.Name = "lblLongitude";
            // 
            // label34
            // 
            resources.ApplyResources(this.label34, "label34");
            this.label34.Name = "label34";
            // 
            // lblTimezone
            // 
            resources.ApplyResources(this.lblTimezone, "lblTimezone");
            this.lblTimezone.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblTimezone.Name = "lblTimezone";
            // 
            // label32
            // 
            resources.ApplyResources(this.label32, "label32");
            this.label32.Name = "label32";
            this.tableLayoutPanelWeather.SetRowSpan(this.label32, 2);
            // 
            // lblMeteoSummerAmbient
            // 
            resources.ApplyResources(this.lblMeteoSummerAmbient, "lblMeteoSummerAmbient");
            this.lblMeteoSummerAmbient.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMeteoSummerAmbient.Name = "lblMeteoSummerAmbient";
            // 
            // label33
            // 
            resources.ApplyResources(this.label33, "label33");
            this.label33.Name = "label33";
            this.tableLayoutPanelWeather.SetRowSpan(this.label33, 2);
            // 
            // lblMeteoWinterAmbient
            // 
            resources.ApplyResources(this.lblMeteoWinterAmbient, "lblMeteoWinterAmbient");
            this.lblMeteoWinterAmbient.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMeteoWinterAmbient.Name = "lblMeteoWinterAmbient";
            // 
            // label35
            // 
            resources.ApplyResources(this.label35, "label35");
            this.label35.Name = "label35";
            // 
            // lblMeteoPeriod
            // 
            resources.ApplyResources(this.lblMeteoPeriod, "lblMeteoPeriod");
            this.lblMeteoPeriod.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblMeteoPeriod.Name = "lblMeteoPeriod";
            // 
            // linkLabelMeteoParameter
            // 
            resources.ApplyResources(this.linkLabelMeteoParameter, "linkLabelMeteoParameter");
            this.linkLabelMeteoParameter.Name = "linkLabelMeteoParameter";
            this.linkLabelMeteoParameter.TabStop = true;
            this.linkLabelMeteoParameter.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.OnMeteoSelectionDataButtonClick);
            // 
            // panel4
            // 
            this.panel4.BackColor = System.Drawing.SystemColors.ActiveBorder;
            this.tableLayoutPanelWeather.SetColumnSpan(this.panel4, 4);
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // panelMeteoFastSelection
            // 
            this.tableLayoutPanelWeather.SetColumnSpan(this.panelMeteoFastSelection, 4);
            resources.ApplyResources(this.panelMeteoFastSelection, "panelMeteoFastSelection");
            this.panelMeteoFastSelection.Name = "panelMeteoFastSelection";
            // 
            // ultraGroupBoxAcNetz
            // 
            this.ultraGroupBoxAcNetz.Controls.Add(this.tableLayoutPanelAcNetz);
            resources.ApplyResources(this.ultraGroupBoxAcNetz, "ultraGroupBoxAcNetz");
            this.ultraGroupBoxAcNetz.Name = "ultraGroupBoxAcNetz";
            // 
            // tableLayoutPanelAcNetz
            // 
            resources.ApplyResources(this.tableLayoutPanelAcNetz, "tableLayoutPanelAcNetz");
            this.tableLayoutPanelAcNetz.Controls.Add(this.panel5, 1, 1);
            this.tableLayoutPanelAcNetz.Controls.Add(this.label3, 1, 3);
            this.tableLayoutPanelAcNetz.Controls.Add(this.lblU, 2, 3);
            this.tableLayoutPanelAcNetz.Controls.Add(this.label6, 1, 4);
            this.tableLayoutPanelAcNetz.Controls.Add(this.lblPhasen, 2, 4);
            this.tableLayoutPanelAcNetz.Controls.Add(this.label5, 1, 5);
            this.tableLayoutPanelAcNetz.Controls.Add(this.lblCosPhi, 2, 5);
            this.tableLayoutPanelAcNetz.Controls.Add(this.lblNetzverluste, 1, 6);
            this.tableLayoutPanelAcNetz.Controls.Add(this.lblNetzverlusteValue, 2, 6);
            this.tableLayoutPanelAcNetz.Controls.Add(this.button1, 1, 0);
            this.tableLayoutPanelAcNetz.Name = "tableLayoutPanelAcNetz";
            // 
            // panel5
            // 
            this.panel5.BackColor = System.Drawing.SystemColors.ActiveBorder;
            this.tableLayoutPanelAcNetz.SetColumnSpan(this.panel5, 2);
            resources.ApplyResources(this.panel5, "panel5");
            this.panel5.Name = "panel5";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // lblU
            // 
            resources.ApplyResources(this.lblU, "lblU");
            this.lblU.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblU.Name = "lblU";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // lblPhasen
            // 
            resources.ApplyResources(this.lblPhasen, "lblPhasen");
            this.lblPhasen.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblPhasen.Name = "lblPhasen";
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // lblCosPhi
            // 
            resources.ApplyResources(this.lblCosPhi, "lblCosPhi");
            this.lblCosPhi.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblCosPhi.Name = "lblCosPhi";
            // 
            // lblNetzverluste
            // 
            resources.ApplyResources(this.lblNetzverluste, "lblNetzverluste");
            this.lblNetzverluste.Name = "lblNetzverluste";
            this.tableLayoutPanelAcNetz.SetRowSpan(this.lblNetzverluste, 2);
            // 
            // lblNetzverlusteValue
            // 
            resources.ApplyResources(this.lblNetzverlusteValue, "lblNetzverlusteValue");
            this.lblNetzverlusteValue.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.lblNetzverlusteValue.Name = "lblNetzverlusteValue";
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.OnAcNetzButtonClick);
            // 
            // ucSystem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "ucSystem";
            this.Tag = "Page";
            ((System.ComponentModel.ISupportInitialize)(this.projectTypeBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.systemTypeBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.financialAnalysisTypeBindingSource)).EndInit();
            this.tableLayoutPanel1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_panel3d)).EndInit();
            this.m_panel3d.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxProjectType)).EndInit();
            this.ultraGroupBoxProjectType.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxWeather)).EndInit();
            this.ultraGroupBoxWeather.ResumeLayout(false);
            this.tableLayoutPanelWeather.ResumeLayout(false);
            this.tableLayoutPanelWeather.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGroupBoxAcNetz)).EndInit();
            this.ultraGroupBoxAcNetz.ResumeLayout(false);
            this.tableLayoutPanelAcNetz.ResumeLayout(false);
            this.tableLayoutPanelAcNetz.PerformLayout();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Container that owns the binding sources; it is disposed in Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.ToolStripButton toolStripButton1;
        private System.Windows.Forms.ToolStripButton toolStripButton2;
        private System.Windows.Forms.ToolStripButton toolStripButton3;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton toolStripButton4;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox ultraPictureBoxProjectType;
        /// <summary>
        /// The designer binds it to projectTypeBindingSource, but InitLayout replaces the
        /// DataSource with _projectTypesInGui. Its SelectedIndexChanged event drives
        /// OnProjectTypeSelected.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBoxSystemTyp;
        private System.Windows.Forms.BindingSource systemTypeBindingSource;
        private System.Windows.Forms.BindingSource financialAnalysisTypeBindingSource;
        private System.Windows.Forms.BindingSource projectTypeBindingSource;
        private System.Windows.Forms.Label lblMeteoData;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.Button btnMeteo;
        private System.Windows.Forms.Label lblU;
        private System.Windows.Forms.Label lblTimezone;
        private System.Windows.Forms.Label lblLongitude;
        private System.Windows.Forms.Label lblLatitude;
        private System.Windows.Forms.Label lblCountry;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label34;
        private System.Windows.Forms.Label label31;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Label lblPhasen;
        private System.Windows.Forms.Label lblCosPhi;
        private System.Windows.Forms.Label lblNetzverlusteValue;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label lblNetzverluste;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxAcNetz;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxWeather;
        private Infragistics.Win.Misc.UltraGroupBox ultraGroupBoxProjectType;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label lblMeteoSummerAmbient;
        private System.Windows.Forms.Label label32;
        private System.Windows.Forms.Label lblMeteoWinterAmbient;
        private System.Windows.Forms.Label label33;
        private System.Windows.Forms.Label lblMeteoPeriod;
        private System.Windows.Forms.Label label35;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelWeather;
        private System.Windows.Forms.LinkLabel linkLabelMeteoParameter;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelAcNetz;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Panel panel5;
        /// <summary>
        /// Hidden by LoadPage when the 3D feature is off.
        /// </summary>
        private Infragistics.Win.Misc.UltraGroupBox m_panel3d;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        private System.Windows.Forms.PictureBox pictureBox1;
        /// <summary>
        /// The 3D switch. Init sets it from m_data.Has3D, and OnInverter3DCheckedChanged may set it
        /// back when a change is declined.
        /// </summary>
        private System.Windows.Forms.CheckBox checkBox1;
        /// <summary>
        /// Host panel for the meteo fast-selection view built in Init.
        /// </summary>
        private System.Windows.Forms.Panel panelMeteoFastSelection;

        #endregion
    }
}
