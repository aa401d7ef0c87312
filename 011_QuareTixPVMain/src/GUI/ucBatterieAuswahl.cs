/*
 * Lets the user pick battery models, a design period and a target autonomy time, then asks a
 * battery-inverter controller for matching cluster configurations and shows them in an embedded
 * ucClusterList. The constructor builds the controls and binds the period and autonomy editors to
 * the ClusterkonfigurationModel. It then shows the given inverter clusters in a disabled list and
 * loads the battery IDs remembered in IniObj, keeping only those the battery repository still
 * holds. The select button replaces those remembered IDs, and the determine button passes the
 * chosen batteries, period index, autonomy time and inverter clusters to the controller and fills
 * the list with the results. The host reads SelectedConfig and ConfigSelected and supplies the
 * CloseDialog and FoundElements callbacks.
 */
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI
{
    public class ucBatterieAuswahl : UserControl
    {
        #region *** Fields ***

        /// <summary>
        /// Inverter clusters this control was created with. They are the only entry shown before a
        /// calculation, they go to the controller with every calculation, and they feed the battery
        /// filter in the select handler.
        /// </summary>
        public List<Cluster.Cluster> InverterConfig;

        /// <summary>
        /// Embedded list that shows the candidate configurations; the constructor adds it to
        /// panelClusterList, and it supplies the user's pick through SelectedConfig.
        /// </summary>
        private readonly ucClusterList _mycluster = new ucClusterList();
        private readonly ClusterkonfigurationModel _inverterConfigViewModel;
        private readonly IClustersPresenter _clusterPresenter;

        /// <summary>
        /// Batteries handed to the controller. LoadSelectedBatteries fills it in the constructor,
        /// so the Count check in the determine handler finds a list from the start.
        /// </summary>
        private List<ViewModels.BatterieDb2Calc> _selectedbatterieDb2Calcs;
        private IBatteryInvConfigurationController _controler;
        private List<Guid> _selectedBatterieIds;
        /// <summary>
        /// Result of the last calculation, with one inner list of clusters per candidate
        /// configuration. It is null until the first determine click, which resets it to an empty
        /// list before calculating.
        /// </summary>
        private List<List<Cluster.Cluster>> _batInvConfigs;

        private IContainer components = null;
        private TableLayoutPanel tableLayoutPanelMain;
        private Label labelSettings1;
        private Label labelSelectedBatteries;
        private Label labelSettings3;
        private ComboBox cmbDesignPeriod;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numAutonomyTime;
        private Button btnDetermineConfig;
        private Label labelSettings4;
        private Button btnSelectBatteries;
        private Label labelSettings2;
        private Panel panelSettings;
        private Panel panelTitle;
        private Label labelTitle;
        private Panel panelClusterList;

        #endregion

        public Action CloseDialog { get; set; }
        /// <summary>
        /// True only once a calculation has produced at least one configuration; a click with no
        /// batteries selected or with an empty result leaves it false.
        /// </summary>
        public bool ConfigSelected => _batInvConfigs != null && _batInvConfigs.Count > 0;

        /// <summary>
        /// Write-only; a controller set here is used from the next determine click on.
        /// </summary>
        public IBatteryInvConfigurationController Controler
        {
            set { _controler = value; }
        }

        public Action FoundElements { get; set; }
        /// <summary>
        /// Read straight from the cluster list, so it follows the user's current pick there.
        /// </summary>
        public List<Cluster.Cluster> SelectedConfig => _mycluster.SelItem;

        public ucBatterieAuswahl(IBatteryInvConfigurationController c, List<Cluster.Cluster> inverterConfig, ClusterkonfigurationModel ClusterModel)
        {
            _controler = c;
            InverterConfig = inverterConfig;
            this._clusterPresenter = _clusterPresenter;
            _inverterConfigViewModel = ClusterModel;
            // Creates and lays out every child control; it has to run before any line below
            // touches the panels or the editors.
            this.ConfigureForm();
            GuiConfig.Instance.ConfigureControls(this.panelSettings);
            GuiConfig.Instance.ConfigureControls(this.panelClusterList);

            this.btnDetermineConfig.Image = Images.batterie;
            this.Tag = "Battery";

            this.panelClusterList.Controls.Add(_mycluster);
            // The cluster list takes the panel's size as it stands after the layout done in
            // ConfigureForm.
            _mycluster.Size = panelClusterList.Size;
            _mycluster.CloseDialog = this.OnCloseDialog;
            // InitDesignSettings relies on the model and InverterConfig assigned above;
            // LoadSelectedBatteries then fills the battery list that the determine button checks.
            this.InitDesignSettings();
            this.LoadSelectedBatteries();
            _mycluster.Text = Properties.Resources.RS_ErmittelnSieDiePassendenBatterienDurchKlickenAufLtLt;
            _mycluster.BatteryVisible = true;
        }

        /// <summary>
        /// Lets the host forward key-up events to the selection handling of the cluster list.
        /// </summary>
        public void VerschaltungsAuswahlKeyUp(KeyEventArgs e)
        {
            this._mycluster.VerschaltungsAuswahlKeyUp(e);
        }

        /// <summary>
        /// Runs one calculation from the current settings and shows its configurations, or a
        /// message in the cluster list when there are no batteries or no result.
        /// </summary>
        private void btnDetermineConfig_Click(object sender, EventArgs e)
        {
            // Reset first, so ConfigSelected reads false while calculating and the Count check
            // further down always has a list.
            this._batInvConfigs = new List<List<Cluster.Cluster>>();
            // Disabled for the duration of the calculation; each branch below enables it again.
            this.btnDetermineConfig.Enabled = false;
            if (this._selectedbatterieDb2Calcs.Count == 0)
            {
                this._mycluster.Text = QuareTix.PV.Main.Properties.Resources.RS_EsWurdeNochKeineBatterieAusgewaehlt;
                this.btnDetermineConfig.Enabled = true;
            }
            else
            {
                try
                {
                    string text;
                    // Passes the editor value as a double and the raw combo index, whose meaning
                    // is set by the item order in InitDesignSettings.
                    this._batInvConfigs = this._controler.GetVerschaltung(
                        (double)this.numAutonomyTime.Value,
                        this.cmbDesignPeriod.SelectedIndex,
                        this._selectedbatterieDb2Calcs,
                        this.InverterConfig,
                        out text
                    );
                    this._mycluster.ClusterList = this._batInvConfigs;
                    this._mycluster.Enabled = true;
                    // Tells the host that a calculation finished; this also runs when the returned
                    // list is empty.
                    if (this.FoundElements != null)
                    {
                        this.FoundElements();
                    }
                }
                catch (Exception)
                {
                    this._mycluster.Text = QuareTix.PV.Main.Properties.Resources.RS_KeineBatterieWRVerschaltung;
                }
                // An empty result is shown as an autonomy time too high for the chosen batteries.
                if (this._batInvConfigs.Count == 0)
                {
                    this._mycluster.Text = QuareTix.PV.Main.Properties.Resources.RS_DieEingegebeneAutonomiezeitIstZuHoch;
                }
                this.btnDetermineConfig.Enabled = true;
            }
        }

        /// <summary>
        /// Given to the cluster list as its close callback; the host must set CloseDialog before
        /// the list raises it.
        /// </summary>
        private void OnCloseDialog()
        {
            this.CloseDialog();
        }

        /// <summary>
        /// Fills the design period choices, binds both editors to the model and shows the inverter
        /// clusters alone until a calculation runs.
        /// </summary>
        private void InitDesignSettings()
        {
            this.cmbDesignPeriod.Items.AddRange(
                new object[]
                {
                    QuareTix.PV.Main.Properties.Resources.RS_Jahr,
                    QuareTix.PV.Main.Properties.Resources.RS_SchlechtesterMonat,
                    QuareTix.PV.Main.Properties.Resources.RS_Jan,
                    QuareTix.PV.Main.Properties.Resources.RS_Feb,
                    QuareTix.PV.Main.Properties.Resources.RS_Mar,
                    QuareTix.PV.Main.Properties.Resources.RS_Apr,
                    QuareTix.PV.Main.Properties.Resources.RS_Mai,
                    QuareTix.PV.Main.Properties.Resources.RS_Jun,
                    QuareTix.PV.Main.Properties.Resources.RS_Jul,
                    QuareTix.PV.Main.Properties.Resources.RS_Aug,
                    QuareTix.PV.Main.Properties.Resources.RS_Sep,
                    QuareTix.PV.Main.Properties.Resources.RS_Okt,
                    QuareTix.PV.Main.Properties.Resources.RS_Nov,
                    QuareTix.PV.Main.Properties.Resources.RS_Dez
                }
            );
            // Binds the editor to the Value of the model's target autonomy time, so the value
            // shown and edited is in days. The limits set next come from the same model and
            // replace the designer limits of 0.5 and 100.
            this.numAutonomyTime.DataBindings.Add("Value", this._inverterConfigViewModel.SollAutonomieZeit, "Value");
            // The combo index is bound to the model's design window value, so the order of the
            // items added above is the contract: 0 is the year, 1 the worst month, and 2 to 13 are
            // January to December. The binding is added after the items so that the bound index
            // has an item to select.
            this.cmbDesignPeriod.DataBindings.Add("SelectedIndex", this._inverterConfigViewModel.Auslegungsfenster, "Value");
            // RoundToDouble turns the model's Min and Max into the editor limits; a value outside
            // them raises numAutonomyTime_ValidationError.
            this.numAutonomyTime.MaxValue = this._inverterConfigViewModel.SollAutonomieZeit.Max.RoundToDouble();
            this.numAutonomyTime.MinValue = this._inverterConfigViewModel.SollAutonomieZeit.Min.RoundToDouble();
            this.numAutonomyTime.MaskInput = "nn:nn";
            this.numAutonomyTime.PromptChar = ' ';

            // Before a calculation the list holds one entry, the inverter clusters alone, and
            // stays disabled so it cannot be picked; the determine handler replaces it and enables
            // the list.
            List<List<Cluster.Cluster>> lis = new List<List<Cluster.Cluster>> { InverterConfig };
            this._mycluster.ClusterList = lis;
            this._mycluster.Enabled = false;
        }

        /// <summary>
        /// Rebuilds the battery list from the IDs remembered in IniObj and writes the count to the
        /// label. For example, three remembered IDs of which one is no longer in the PV battery
        /// repository give two batteries and the plural wording.
        /// </summary>
        private void LoadSelectedBatteries()
        {
            var repo = ProductRepositoryFactory.GetRepositoryForProductType<Products_PVBattery>();
            var list = repo.GetEntities().Select(d => d.ID);

            // Keeps the order of LastBatIDs and drops IDs the repository does not return.
            var infoSelectedBatterieIds = IniObj.Instance.LastBatIDs.Where(i => list.Contains(i)).Select(i => i);

            _selectedBatterieIds = infoSelectedBatterieIds.ToList();

            this._selectedbatterieDb2Calcs = new BatterieService().GetBatteriesForCalculation(_selectedBatterieIds).ToList();
            // If the resource text cannot be formatted with these arguments, the label falls back
            // to a count of 0.
            try
            {
                this.labelSelectedBatteries.Text = string.Format(Properties.Resources.RS_BatteriemodelleAusgewaehlt, this._selectedbatterieDb2Calcs.Count, Properties.Resources.RS_Batteriemodelle);
            }
            catch (Exception)
            {
                this.labelSelectedBatteries.Text = string.Format(Properties.Resources.RS_BatteriemodelleAusgewaehlt, 0, Properties.Resources.RS_Batteriemodelle);
            }

            // Exactly one battery switches to the singular noun; zero, or two and more, keep the
            // plural.
            if (this._selectedbatterieDb2Calcs.Count == 1)
            {
                this.labelSelectedBatteries.Text = string.Format(Properties.Resources.RS_BatteriemodelleAusgewaehlt, this._selectedbatterieDb2Calcs.Count, Properties.Resources.RS_Batteriemodell);
            }
        }

        /// <summary>
        /// Opens the battery selection, preselected with the remembered IDs and filtered by
        /// ClusterController for all clusters in InverterConfig, and stores a non-empty selection
        /// as the new remembered IDs.
        /// </summary>
        private void btnSelectBatteries_Click(object sender, EventArgs e)
        {
            this._selectedbatterieDb2Calcs = new List<ViewModels.BatterieDb2Calc>();
            PVDBViewLoader pvdbViewLoader = new PVDBViewLoader();
            List<Guid> lastbatidle = IniObj.Instance.LastBatIDs;
            List<Guid> list2 = pvdbViewLoader.LoadBatterieWithSelectionList(lastbatidle, new ClusterController().GetBatterieFilterForAllClusters(true, this.InverterConfig));
            // An empty result is not stored. The calculation list cleared above is rebuilt from
            // the remembered IDs, so it and the label show the same batteries.
            if (list2.Count == 0)
            {
                this.LoadSelectedBatteries();
                return;
            }
            // Stored before LoadSelectedBatteries runs, because that method reads the IDs back
            // from IniObj.
            IniObj.Instance.LastBatIDs = list2;
            BatterieService batterieService = new BatterieService();
            this._selectedbatterieDb2Calcs = (from i in batterieService.GetBatteriesForCalculation(list2).ToList<ViewModels.BatterieDb2Calc>().ToList<ViewModels.BatterieDb2Calc>()
                                              select i).ToList<ViewModels.BatterieDb2Calc>();
            new BatterieService().GetBatteriesForSaving(list2);
            // Refreshes list and label from the IDs just stored, keeping only those the repository
            // still holds.
            this.LoadSelectedBatteries();
        }

        /// <summary>
        /// Any value that fails validation is replaced by the editor's upper limit, which after
        /// InitDesignSettings is the model's maximum and not the designer's 100.
        /// </summary>
        private void numAutonomyTime_ValidationError(object sender, Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs e)
        {
            this.numAutonomyTime.Value = this.numAutonomyTime.MaxValue;
        }

        /// <summary>
        /// Disposes the component container, if one exists, before the base control releases its
        /// child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);

        }

        /// <summary>
        /// Builds the control tree, a table with the title in row 0, the settings panel in row 1
        /// and the cluster list panel in row 2. Layout is suspended and the numeric editor held in
        /// BeginInit while properties and localized resources are applied, then resumed at the end
        /// so the layout is computed once.
        /// </summary>
        private void ConfigureForm()
        {
            var resources = new System.ComponentModel.ComponentResourceManager(typeof(ucBatterieAuswahl));
            this.tableLayoutPanelMain = new TableLayoutPanel();
            this.panelSettings = new Panel();
            this.labelSettings1 = new Label();
            this.labelSettings2 = new Label();
            this.numAutonomyTime = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelSelectedBatteries = new Label();
            this.btnDetermineConfig = new Button();
            this.btnSelectBatteries = new Button();
            this.cmbDesignPeriod = new ComboBox();
            this.labelSettings3 = new Label();
            this.labelSettings4 = new Label();
            this.panelTitle = new Panel();
            this.labelTitle = new Label();
            this.panelClusterList = new Panel();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelSettings.SuspendLayout();
            ((ISupportInitialize)(this.numAutonomyTime)).BeginInit();
            this.panelTitle.SuspendLayout();
            this.SuspendLayout();

            // ApplyResources sets the culture-specific properties of each control from the
            // resource entry with its name.
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelSettings, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.panelTitle, 0, 0);
            this.tableLayoutPanelMain.Controls.Add(this.panelClusterList, 0, 2);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            this.panelSettings.Controls.Add(this.labelSettings1);
            this.panelSettings.Controls.Add(this.labelSettings2);
            this.panelSettings.Controls.Add(this.numAutonomyTime);
            this.panelSettings.Controls.Add(this.labelSelectedBatteries);
            this.panelSettings.Controls.Add(this.btnDetermineConfig);
            this.panelSettings.Controls.Add(this.btnSelectBatteries);
            this.panelSettings.Controls.Add(this.cmbDesignPeriod);
            this.panelSettings.Controls.Add(this.labelSettings3);
            this.panelSettings.Controls.Add(this.labelSettings4);
            resources.ApplyResources(this.panelSettings, "panelSettings");
            this.panelSettings.Name = "panelSettings";

            resources.ApplyResources(this.labelSettings1, "labelSettings1");
            this.labelSettings1.Name = "labelSettings1";

            resources.ApplyResources(this.labelSettings2, "labelSettings2");
            this.labelSettings2.Name = "labelSettings2";

            resources.ApplyResources(this.numAutonomyTime, "numAutonomyTime");
            this.numAutonomyTime.MaskInput = "nn:nn";
            this.numAutonomyTime.MaxValue = ((object)(100d));
            this.numAutonomyTime.MinValue = ((object)(0.5d));
            this.numAutonomyTime.Name = "numAutonomyTime";
            this.numAutonomyTime.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numAutonomyTime.PromptChar = ' ';
            // Wires the handler that puts rejected input back to the upper limit.
            this.numAutonomyTime.ValidationError += new Infragistics.Win.UltraWinEditors.UltraNumericEditorBase.ValidationErrorEventHandler(this.numAutonomyTime_ValidationError);

            resources.ApplyResources(this.labelSelectedBatteries, "labelSelectedBatteries");
            this.labelSelectedBatteries.Name = "labelSelectedBatteries";

            this.btnDetermineConfig.Image = Images.batterie;
            resources.ApplyResources(this.btnDetermineConfig, "btnDetermineConfig");
            this.btnDetermineConfig.Name = "btnDetermineConfig";
            this.btnDetermineConfig.UseVisualStyleBackColor = true;
            this.btnDetermineConfig.Click += new EventHandler(this.btnDetermineConfig_Click);

            resources.ApplyResources(this.btnSelectBatteries, "btnSelectBatteries");
            this.btnSelectBatteries.Name = "btnSelectBatteries";
            this.btnSelectBatteries.UseVisualStyleBackColor = true;
            this.btnSelectBatteries.Click += new EventHandler(this.btnSelectBatteries_Click);

            this.cmbDesignPeriod.FormattingEnabled = true;
            resources.ApplyResources(this.cmbDesignPeriod, "cmbDesignPeriod");
            this.cmbDesignPeriod.Name = "cmbDesignPeriod";

            resources.ApplyResources(this.labelSettings3, "labelSettings3");
            this.labelSettings3.Name = "labelSettings3";

            resources.ApplyResources(this.labelSettings4, "labelSettings4");
            this.labelSettings4.Name = "labelSettings4";
            this.panelTitle.Controls.Add(this.labelTitle);
            resources.ApplyResources(this.panelTitle, "panelTitle");
            this.panelTitle.Name = "panelTitle";

            resources.ApplyResources(this.labelTitle, "labelTitle");
            this.labelTitle.Name = "labelTitle";

            resources.ApplyResources(this.panelClusterList, "panelClusterList");
            this.panelClusterList.Name = "panelClusterList";

            // Applies the control's own localized size and properties from the resource entry
            // named $this.
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = "ucBatterieAuswahl";
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelSettings.ResumeLayout(false);
            this.panelSettings.PerformLayout();
            ((ISupportInitialize)(this.numAutonomyTime)).EndInit();
            this.panelTitle.ResumeLayout(false);
            this.panelTitle.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
