/*
 * Presents the consumption page: a tree of consumption groups on the left, a detail view on the
 * right, and summary labels at the bottom. LoadPage creates the presenter, applies program
 * colours, switches the layout between off-grid and grid-connected systems, and then binds the
 * shared VerbrauchModel into the controls. Selecting a tree node swaps the detail panel's single
 * child. The root gets a fresh total-consumption view, and each group gets a cached per-group
 * control that reports edits back through LastabwurfControl_Changed to refresh the summary.
 * Toggling load shedding rebuilds the tree, and several handlers end by updating status and
 * sending collected errors.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.WorkflowManager;
using Infragistics.Win;
using Infragistics.Win.UltraWinTree;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.Misc;

namespace QuareTix.PV.Main.GUI
{
    public class ucVerbrauch : Page
    {
        /// <summary>
        /// The caption goes to the Page base; no model values are read here, and they arrive only
        /// when LoadPage runs.
        /// </summary>
        public ucVerbrauch(string caption)
            : base(caption)
        {
            components = null;
            InitializeComponent();
        }

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.SplitContainer splitContainer;
        private Infragistics.Win.UltraWinTree.UltraTree treeVerbrauch;
        private System.Windows.Forms.CheckBox checkBoxLastabwurf;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxVerbrauch;
        private System.Windows.Forms.Panel panelLastabwurf;
        private Infragistics.Win.Misc.UltraGroupBox groupBoxOffGrid;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelLeistung;
        private System.Windows.Forms.RadioButton radioButtonBerechnen;
        private System.Windows.Forms.RadioButton radioButtonEingeben;
        private System.Windows.Forms.Label labelZeitBerechnet;
        private System.Windows.Forms.Label labelZeitEingegeben;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericLeistungEingabe;
        private System.Windows.Forms.Label labelLeistungBerechnet;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelJahresverbrauch;
        private System.Windows.Forms.Label labelJahresverbrauchCaption;
        private System.Windows.Forms.Label labelLastabwurfCaption;
        private System.Windows.Forms.Label labelJahresverbrauch;
        private System.Windows.Forms.Label labelLastabwurfSumme;
        private System.Windows.Forms.Panel panelDetails;
        private System.Windows.Forms.Panel panelNetz;
        private System.Windows.Forms.Label labelSpitzenlastWert;
        private System.Windows.Forms.Label labelSpitzenlast;
        private System.Windows.Forms.Label labelJahresverbrauchNetz;
        private System.Windows.Forms.Label labelJahresverbrauchNetzCaption;
        private System.Windows.Forms.Panel panelBottom;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelNetz;

        /// <summary> 
        /// Bereinigen aller verwendeten Ressourcen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Windows Form-Designer generierter Code
        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ucVerbrauch));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxVerbrauch = new Infragistics.Win.Misc.UltraGroupBox();
            this.splitContainer = new System.Windows.Forms.SplitContainer();
            this.treeVerbrauch = new Infragistics.Win.UltraWinTree.UltraTree();
            this.panelLastabwurf = new System.Windows.Forms.Panel();
            this.checkBoxLastabwurf = new System.Windows.Forms.CheckBox();
            this.panelDetails = new System.Windows.Forms.Panel();
            this.panelBottom = new System.Windows.Forms.Panel();
            this.groupBoxOffGrid = new Infragistics.Win.Misc.UltraGroupBox();
            this.tableLayoutPanelJahresverbrauch = new System.Windows.Forms.TableLayoutPanel();
            this.labelJahresverbrauchCaption = new System.Windows.Forms.Label();
            this.labelLastabwurfCaption = new System.Windows.Forms.Label();
            this.labelJahresverbrauch = new System.Windows.Forms.Label();
            this.labelLastabwurfSumme = new System.Windows.Forms.Label();
            this.tableLayoutPanelLeistung = new System.Windows.Forms.TableLayoutPanel();
            this.radioButtonBerechnen = new System.Windows.Forms.RadioButton();
            this.radioButtonEingeben = new System.Windows.Forms.RadioButton();
            this.labelZeitBerechnet = new System.Windows.Forms.Label();
            this.labelZeitEingegeben = new System.Windows.Forms.Label();
            this.numericLeistungEingabe = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.labelLeistungBerechnet = new System.Windows.Forms.Label();
            this.panelNetz = new System.Windows.Forms.Panel();
            this.tableLayoutPanelNetz = new System.Windows.Forms.TableLayoutPanel();
            this.labelJahresverbrauchNetzCaption = new System.Windows.Forms.Label();
            this.labelSpitzenlastWert = new System.Windows.Forms.Label();
            this.labelSpitzenlast = new System.Windows.Forms.Label();
            this.labelJahresverbrauchNetz = new System.Windows.Forms.Label();
            this.tableLayoutPanelMain.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxVerbrauch)).BeginInit();
            this.groupBoxVerbrauch.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).BeginInit();
            this.splitContainer.Panel1.SuspendLayout();
            this.splitContainer.Panel2.SuspendLayout();
            this.splitContainer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.treeVerbrauch)).BeginInit();
            this.panelLastabwurf.SuspendLayout();
            this.panelBottom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxOffGrid)).BeginInit();
            this.groupBoxOffGrid.SuspendLayout();
            this.tableLayoutPanelJahresverbrauch.SuspendLayout();
            this.tableLayoutPanelLeistung.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericLeistungEingabe)).BeginInit();
            this.panelNetz.SuspendLayout();
            this.tableLayoutPanelNetz.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.groupBoxVerbrauch, 1, 2);
            this.tableLayoutPanelMain.Controls.Add(this.panelBottom, 1, 3);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // groupBoxVerbrauch
            // 
            this.groupBoxVerbrauch.Controls.Add(this.splitContainer);
            resources.ApplyResources(this.groupBoxVerbrauch, "groupBoxVerbrauch");
            this.groupBoxVerbrauch.Name = "groupBoxVerbrauch";
            // 
            // splitContainer
            // 
            resources.ApplyResources(this.splitContainer, "splitContainer");
            this.splitContainer.Name = "splitContainer";
            // 
            // splitContainer.Panel1
            // 
            this.splitContainer.Panel1.Controls.Add(this.treeVerbrauch);
            this.splitContainer.Panel1.Controls.Add(this.panelLastabwurf);
            // 
            // splitContainer.Panel2
            // 
            this.splitContainer.Panel2.Controls.Add(this.panelDetails);
            this.splitContainer.TabStop = false;
            // 
            // treeVerbrauch
            // 
            this.treeVerbrauch.ColumnSettings.AllowColMoving = Infragistics.Win.Layout.GridBagLayoutAllowMoving.AllowAll;
            this.treeVerbrauch.ColumnSettings.AllowSorting = Infragistics.Win.DefaultableBoolean.False;
            this.treeVerbrauch.ColumnSettings.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Rounded4;
            this.treeVerbrauch.ColumnSettings.BorderStyleColumnHeader = Infragistics.Win.UIElementBorderStyle.None;
            appearance1.BackColor = System.Drawing.Color.White;
            appearance1.BackColor2 = System.Drawing.Color.White;
            appearance1.BorderColor = System.Drawing.Color.White;
            appearance1.BorderColor2 = System.Drawing.Color.White;
            appearance1.BorderColor3DBase = System.Drawing.Color.White;
            appearance1.ForeColor = System.Drawing.Color.White;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.treeVerbrauch.ColumnSettings.ColumnHeaderAppearance = appearance1;
            this.treeVerbrauch.ColumnSettings.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
            this.treeVerbrauch.ColumnSettings.LabelPosition = Infragistics.Win.UltraWinTree.NodeLayoutLabelPosition.None;
            this.treeVerbrauch.ColumnSettings.ShowBandNodes = Infragistics.Win.UltraWinTree.ShowBandNodes.Never;
            this.treeVerbrauch.ColumnSettings.ShowSortIndicators = Infragistics.Win.DefaultableBoolean.False;
            resources.ApplyResources(this.treeVerbrauch, "treeVerbrauch");
            this.treeVerbrauch.HideExpansionIndicators = Infragistics.Win.UltraWinTree.HideExpansionIndicators.Always;
            this.treeVerbrauch.HideSelection = false;
            this.treeVerbrauch.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.treeVerbrauch.Name = "treeVerbrauch";
            this.treeVerbrauch.NodeConnectorColor = System.Drawing.SystemColors.ControlDark;
            this.treeVerbrauch.NodeConnectorStyle = Infragistics.Win.UltraWinTree.NodeConnectorStyle.Dotted;
            this.treeVerbrauch.AfterSelect += new Infragistics.Win.UltraWinTree.AfterNodeSelectEventHandler(this.treeVerbrauch_AfterSelect);
            // 
            // panelLastabwurf
            // 
            this.panelLastabwurf.BackColor = System.Drawing.SystemColors.ControlLight;
            this.panelLastabwurf.Controls.Add(this.checkBoxLastabwurf);
            resources.ApplyResources(this.panelLastabwurf, "panelLastabwurf");
            this.panelLastabwurf.Name = "panelLastabwurf";
            // 
            // checkBoxLastabwurf
            // 
            resources.ApplyResources(this.checkBoxLastabwurf, "checkBoxLastabwurf");
            this.checkBoxLastabwurf.Name = "checkBoxLastabwurf";
            this.checkBoxLastabwurf.TabStop = false;
            this.checkBoxLastabwurf.UseVisualStyleBackColor = true;
            this.checkBoxLastabwurf.CheckedChanged += new System.EventHandler(this.checkBoxLastabwurf_CheckedChanged);
            // 
            // panelDetails
            // 
            this.panelDetails.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.panelDetails, "panelDetails");
            this.panelDetails.Name = "panelDetails";
            // 
            // panelBottom
            // 
            this.panelBottom.Controls.Add(this.groupBoxOffGrid);
            this.panelBottom.Controls.Add(this.panelNetz);
            resources.ApplyResources(this.panelBottom, "panelBottom");
            this.panelBottom.Name = "panelBottom";
            // 
            // groupBoxOffGrid
            // 
            this.groupBoxOffGrid.Controls.Add(this.tableLayoutPanelJahresverbrauch);
            this.groupBoxOffGrid.Controls.Add(this.tableLayoutPanelLeistung);
            resources.ApplyResources(this.groupBoxOffGrid, "groupBoxOffGrid");
            this.groupBoxOffGrid.Name = "groupBoxOffGrid";
            // 
            // tableLayoutPanelJahresverbrauch
            // 
            resources.ApplyResources(this.tableLayoutPanelJahresverbrauch, "tableLayoutPanelJahresverbrauch");
            this.tableLayoutPanelJahresverbrauch.Controls.Add(this.labelJahresverbrauchCaption, 0, 0);
            this.tableLayoutPanelJahresverbrauch.Controls.Add(this.labelLastabwurfCaption, 0, 1);
            this.tableLayoutPanelJahresverbrauch.Controls.Add(this.labelJahresverbrauch, 1, 0);
            this.tableLayoutPanelJahresverbrauch.Controls.Add(this.labelLastabwurfSumme, 1, 1);
            this.tableLayoutPanelJahresverbrauch.Name = "tableLayoutPanelJahresverbrauch";
            // 
            // labelJahresverbrauchCaption
            // 
            resources.ApplyResources(this.labelJahresverbrauchCaption, "labelJahresverbrauchCaption");
            this.labelJahresverbrauchCaption.Name = "labelJahresverbrauchCaption";
            // 
            // labelLastabwurfCaption
            // 
            resources.ApplyResources(this.labelLastabwurfCaption, "labelLastabwurfCaption");
            this.labelLastabwurfCaption.Name = "labelLastabwurfCaption";
            // 
            // labelJahresverbrauch
            // 
            resources.ApplyResources(this.labelJahresverbrauch, "labelJahresverbrauch");
            this.labelJahresverbrauch.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.labelJahresverbrauch.Name = "labelJahresverbrauch";
            // 
            // labelLastabwurfSumme
            // 
            resources.ApplyResources(this.labelLastabwurfSumme, "labelLastabwurfSumme");
            this.labelLastabwurfSumme.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.labelLastabwurfSumme.Name = "labelLastabwurfSumme";
            // 
            // tableLayoutPanelLeistung
            // 
            resources.ApplyResources(this.tableLayoutPanelLeistung, "tableLayoutPanelLeistung");
            this.tableLayoutPanelLeistung.Controls.Add(this.radioButtonBerechnen, 0, 0);
            this.tableLayoutPanelLeistung.Controls.Add(this.radioButtonEingeben, 0, 1);
            this.tableLayoutPanelLeistung.Controls.Add(this.labelZeitBerechnet, 2, 0);
            this.tableLayoutPanelLeistung.Controls.Add(this.labelZeitEingegeben, 2, 1);
            this.tableLayoutPanelLeistung.Controls.Add(this.numericLeistungEingabe, 1, 1);
            this.tableLayoutPanelLeistung.Controls.Add(this.labelLeistungBerechnet, 1, 0);
            this.tableLayoutPanelLeistung.Name = "tableLayoutPanelLeistung";
            // 
            // radioButtonBerechnen
            // 
            resources.ApplyResources(this.radioButtonBerechnen, "radioButtonBerechnen");
            this.radioButtonBerechnen.Name = "radioButtonBerechnen";
            this.radioButtonBerechnen.TabStop = true;
            this.radioButtonBerechnen.UseVisualStyleBackColor = true;
            // 
            // radioButtonEingeben
            // 
            resources.ApplyResources(this.radioButtonEingeben, "radioButtonEingeben");
            this.radioButtonEingeben.Name = "radioButtonEingeben";
            this.radioButtonEingeben.TabStop = true;
            this.radioButtonEingeben.UseVisualStyleBackColor = true;
            this.radioButtonEingeben.CheckedChanged += new System.EventHandler(this.radioButtonEingeben_CheckedChanged);
            // 
            // labelZeitBerechnet
            // 
            resources.ApplyResources(this.labelZeitBerechnet, "labelZeitBerechnet");
            this.labelZeitBerechnet.Name = "labelZeitBerechnet";
            // 
            // labelZeitEingegeben
            // 
            resources.ApplyResources(this.labelZeitEingegeben, "labelZeitEingegeben");
            this.labelZeitEingegeben.Name = "labelZeitEingegeben";
            // 
            // numericLeistungEingabe
            // 
            resources.ApplyResources(this.numericLeistungEingabe, "numericLeistungEingabe");
            this.numericLeistungEingabe.MaskInput = "nnn.nnn.nnn";
            this.numericLeistungEingabe.MaxValue = ((object)(100000d));
            this.numericLeistungEingabe.MinValue = ((object)(0d));
            this.numericLeistungEingabe.Name = "numericLeistungEingabe";
            this.numericLeistungEingabe.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            this.numericLeistungEingabe.PromptChar = ' ';
            this.numericLeistungEingabe.KeyUp += new System.Windows.Forms.KeyEventHandler(this.numericLeistungEingabe_KeyUp);
            this.numericLeistungEingabe.Validated += new System.EventHandler(this.numericLeistungEingabe_Validated);
            // 
            // labelLeistungBerechnet
            // 
            resources.ApplyResources(this.labelLeistungBerechnet, "labelLeistungBerechnet");
            this.labelLeistungBerechnet.ForeColor = System.Drawing.SystemColors.ControlDarkDark;
            this.labelLeistungBerechnet.Name = "labelLeistungBerechnet";
            // 
            // panelNetz
            // 
            this.panelNetz.Controls.Add(this.tableLayoutPanelNetz);
            resources.ApplyResources(this.panelNetz, "panelNetz");
            this.panelNetz.Name = "panelNetz";
            // 
            // tableLayoutPanelNetz
            // 
            resources.ApplyResources(this.tableLayoutPanelNetz, "tableLayoutPanelNetz");
            this.tableLayoutPanelNetz.Controls.Add(this.labelJahresverbrauchNetzCaption, 0, 0);
            this.tableLayoutPanelNetz.Controls.Add(this.labelSpitzenlastWert, 1, 1);
            this.tableLayoutPanelNetz.Controls.Add(this.labelSpitzenlast, 0, 1);
            this.tableLayoutPanelNetz.Controls.Add(this.labelJahresverbrauchNetz, 1, 0);
            this.tableLayoutPanelNetz.Name = "tableLayoutPanelNetz";
            // 
            // labelJahresverbrauchNetzCaption
            // 
            resources.ApplyResources(this.labelJahresverbrauchNetzCaption, "labelJahresverbrauchNetzCaption");
            this.labelJahresverbrauchNetzCaption.Name = "labelJahresverbrauchNetzCaption";
            // 
            // labelSpitzenlastWert
            // 
            resources.ApplyResources(this.labelSpitzenlastWert, "labelSpitzenlastWert");
            this.labelSpitzenlastWert.Name = "labelSpitzenlastWert";
            // 
            // labelSpitzenlast
            // 
            resources.ApplyResources(this.labelSpitzenlast, "labelSpitzenlast");
            this.labelSpitzenlast.Name = "labelSpitzenlast";
            // 
            // labelJahresverbrauchNetz
            // 
            resources.ApplyResources(this.labelJahresverbrauchNetz, "labelJahresverbrauchNetz");
            this.labelJahresverbrauchNetz.Name = "labelJahresverbrauchNetz";
            // 
            // ucVerbrauch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.BackColor = System.Drawing.Color.White;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = "ucVerbrauch";
            this.Tag = "System";
            this.tableLayoutPanelMain.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxVerbrauch)).EndInit();
            this.groupBoxVerbrauch.ResumeLayout(false);
            this.splitContainer.Panel1.ResumeLayout(false);
            this.splitContainer.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer)).EndInit();
            this.splitContainer.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.treeVerbrauch)).EndInit();
            this.panelLastabwurf.ResumeLayout(false);
            this.panelLastabwurf.PerformLayout();
            this.panelBottom.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.groupBoxOffGrid)).EndInit();
            this.groupBoxOffGrid.ResumeLayout(false);
            this.tableLayoutPanelJahresverbrauch.ResumeLayout(false);
            this.tableLayoutPanelJahresverbrauch.PerformLayout();
            this.tableLayoutPanelLeistung.ResumeLayout(false);
            this.tableLayoutPanelLeistung.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericLeistungEingabe)).EndInit();
            this.panelNetz.ResumeLayout(false);
            this.tableLayoutPanelNetz.ResumeLayout(false);
            this.tableLayoutPanelNetz.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        #region LoadPage
        public override void LoadPage()
        {
            base.LoadPage();
            // The presenter must exist before BindData, because BuildTree selects a node and the
            // resulting AfterSelect passes Presenter into every detail control it creates.
            Presenter = new VerbrauchOffGridPresenter();
            // Colours come from the ColorsPV singleton at load time and override the designer
            // colours set in InitializeComponent.
            splitContainer.BackColor = global::QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BottomPanelsBordersToolBars;
            panelLastabwurf.BackColor = global::QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BottomPanelsBordersToolBars;
            splitContainer.Panel1.BackColor = global::QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BackGround;
            splitContainer.Panel2.BackColor = global::QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BackGround;
            panelDetails.BackColor = global::QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BackGround;
            labelJahresverbrauchNetzCaption.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            labelSpitzenlast.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            labelJahresverbrauchNetz.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            labelSpitzenlastWert.ForeColor = ColorsPV.Instance.HeadersAndDiagram;
            // UpdateSummary picks its labels by the same off-grid flag, so the panels shown here
            // are the ones it fills.
            UpdateLayoutForSystemType();
            BindData();
        }
        #endregion
        /// <summary>
        /// Set once in LoadPage and handed to each ucGesamtVerbrauch and ucLastabwurf created in
        /// treeVerbrauch_AfterSelect.
        /// </summary>
        private IVerbrauchOffGridPresenter Presenter
        {
            get { return presenter; }
            set { presenter = value; }
        }
        private IVerbrauchOffGridPresenter presenter;
        private void UpdateLayoutForSystemType()
        {
            // Off-grid systems show the group tree, the load-shedding strip and the off-grid
            // summary box; grid systems hide these and show panelNetz instead.
            bool offGrid = ModelClass.Instance.SystemData.OffGrid;
            tableLayoutPanelLeistung.Visible = offGrid;
            splitContainer.Panel1.Visible = offGrid;
            groupBoxOffGrid.Visible = offGrid;
            panelNetz.Visible = !offGrid;
            // The strip holding the load-shedding checkbox is given height 23 so it shows, and
            // height 0 hides it for grid systems.
            if (offGrid) panelLastabwurf.Height = 23;
            else
            {
                panelLastabwurf.Height = 0;
                // Row 3 of tableLayoutPanelMain holds panelBottom, and its style height is set to
                // 50 for the grid summary; this indexer needs at least four row styles from the
                // resources. Collapsing Panel1 gives the detail side the full width.
                tableLayoutPanelMain.RowStyles[3].Height = 50;
                splitContainer.Panel1Collapsed = true;
            }
        }
        private void BindData()
        {
            // The model comes from the ModelClass singleton, so edits made on this page go
            // straight into the shared data.
            verbrauchModel = ModelClass.Instance.VerbrauchData;
            // The binding sets the stored flag into the box; its handler, which rebuilds the tree and
            // selects a node, must not run before the detail-control cache below exists.
            checkBoxLastabwurf.CheckedChanged -= new System.EventHandler(this.checkBoxLastabwurf_CheckedChanged);
            SetOrResetDataBinding(checkBoxLastabwurf, new System.Windows.Forms.Binding(HiddenStrings.HiddenStringTable.Get(279566), verbrauchModel.Lastabwurf, HiddenStrings.HiddenStringTable.Get(279584)));
            checkBoxLastabwurf.CheckedChanged += new System.EventHandler(this.checkBoxLastabwurf_CheckedChanged);
            // This is the editor's only binding; numericLeistungEingabe_KeyUp writes through
            // DataBindings[0] and so relies on this call having run.
            SetOrResetDataBinding(numericLeistungEingabe, new System.Windows.Forms.Binding(HiddenStrings.HiddenStringTable.Get(279598), verbrauchModel.LeistungEingabe, HiddenStrings.HiddenStringTable.Get(279612)));
            // Setting Checked raises radioButtonEingeben_CheckedChanged only when the state
            // actually changes, and that handler writes the value back and enables or disables the
            // input editor. Both buttons share tableLayoutPanelLeistung, so checking one unchecks
            // the other.
            this.radioButtonEingeben.Checked = verbrauchModel.LeistungEingebenStattBerechnen.Value;
            radioButtonBerechnen.Checked = !verbrauchModel.LeistungEingebenStattBerechnen.Value;
            UpdateBerechneteLeistung();
            // The entered-power time label is filled only here; UpdateBerechneteLeistung refreshes
            // just the calculated value and time.
            labelZeitEingegeben.Text = string.Format(HiddenStrings.HiddenStringTable.Get(279632), verbrauchModel.VerbrauchMaxLeistungZeitEingegeben);
            // The dictionary is recreated on each bind, which drops detail controls made earlier.
            // It must exist before BuildTree, because its node selection reaches
            // treeVerbrauch_AfterSelect, which reads and fills it.
            lastabwurfControls = new Dictionary<VerbrauchGruppe, ucLastabwurf>();
            BuildTree();
            UpdateSummary(checkBoxLastabwurf.Checked);
            ErrorController.Instance.CollectErrorsAndSend();
        }
        private VerbrauchModel verbrauchModel;
        private Dictionary<QuareTix.PV.Main.Consumption.VerbrauchGruppe, ucLastabwurf> lastabwurfControls;
        private void checkBoxLastabwurf_CheckedChanged(object sender, EventArgs e)
        {
            // The model flag is written first and the prio groups are then removed or loaded, so
            // BuildTree and UpdateSummary read groups that match the new setting.
            verbrauchModel.Lastabwurf.Value = checkBoxLastabwurf.Checked;
            if (!checkBoxLastabwurf.Checked) verbrauchModel.RemovePrios();
            else verbrauchModel.LoadPrios();
            BuildTree();
            UpdateSummary(checkBoxLastabwurf.Checked);
            ErrorController.Instance.CollectErrorsAndSend();
        }
        private void BuildTree()
        {
            // After the rebuild the root sits at level 0 and the groups at level 1.
            // treeVerbrauch_AfterSelect uses level 0 to choose the total view and the node Tag to
            // find the group.
            treeVerbrauch.Nodes.Clear();
            UltraTreeNode root = treeVerbrauch.Nodes.Add(QuareTix.PV.Main.Properties.Resources.RS_Verbrauch);
            UltraTreeNode node = root.Nodes.Add(QuareTix.PV.Main.Properties.Resources.RS_KeinLastabwurf);
            node.Tag = verbrauchModel.KeinPrio;
            // With load shedding off only the no-shedding group appears; with it on, two more
            // nodes tagged Prio1 and Prio2 follow.
            if (checkBoxLastabwurf.Checked)
            {
                node = root.Nodes.Add(QuareTix.PV.Main.Properties.Resources.RS_Lastabwurf + HiddenStrings.HiddenStringTable.Get(279656));
                node.Tag = verbrauchModel.Prio1;
                node = root.Nodes.Add(QuareTix.PV.Main.Properties.Resources.RS_Lastabwurf + HiddenStrings.HiddenStringTable.Get(279664));
                node.Tag = verbrauchModel.Prio2;
            }
            treeVerbrauch.Nodes[0].Expanded = true;
            // Selecting the first child raises AfterSelect, so after each rebuild the detail panel
            // shows the no-shedding group.
            treeVerbrauch.Nodes[0].Nodes[0].Selected = true;
        }
        private void radioButtonEingeben_CheckedChanged(object sender, EventArgs e)
        {
            // Both choices arrive here: checking Berechnen unchecks Eingeben and sends false, so
            // the model flag and the editor's Enabled state follow either button.
            verbrauchModel.LeistungEingebenStattBerechnen.Value = ((System.Windows.Forms.RadioButton)sender).Checked;
            numericLeistungEingabe.Enabled = ((System.Windows.Forms.RadioButton)sender).Checked;
            StatusInterface.UpdateStatus();
        }
        private void UpdateBerechneteLeistung()
        {
            labelLeistungBerechnet.Text = verbrauchModel.VerbrauchsleistungBerechnetMax.ToString();
            labelZeitBerechnet.Text = string.Format(HiddenStrings.HiddenStringTable.Get(279672), verbrauchModel.VerbrauchMaxLeistungZeitBerechnet);
        }
        private void UpdateSummary(bool lastabwurf)
        {
            if (ModelClass.Instance.SystemData.OffGrid)
            {
                // Example: Prio1 at 1200 kWh and Prio2 at 800 kWh give a shed total of 2000,
                // formatted by the table string. With shedding off, the label keeps its old text
                // but is hidden below.
                if (lastabwurf)
                {
                    double prio1Summe = verbrauchModel.Prio1.LastSummeW.JahreswertkWh;
                    double prio2Summe = verbrauchModel.Prio2.LastSummeW.JahreswertkWh;
                    labelLastabwurfSumme.Text = string.Format(HiddenStrings.HiddenStringTable.Get(279696), prio1Summe + prio2Summe);
                }
                labelJahresverbrauch.Text = verbrauchModel.Verbrauch.JahreswertGui;
                labelLastabwurfSumme.Visible = lastabwurf;
                labelLastabwurfCaption.Visible = lastabwurf;
                UpdateBerechneteLeistung();
            }
            else
            {
                // Grid systems show only annual consumption and peak load, because
                // UpdateLayoutForSystemType hides the off-grid labels.
                labelJahresverbrauchNetz.Text = verbrauchModel.Verbrauch.JahreswertGui;
                labelSpitzenlastWert.Text = verbrauchModel.VerbrauchsleistungMaxText;
                labelSpitzenlast.Text = QuareTix.PV.Main.Properties.Resources.RS_Spitzenlast;
            }
            UpdateStatus();
        }
        private void numericLeistungEingabe_KeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // && binds tighter than ||, so the test is numpad 0–9 or top-row 0–9. Keys such as
            // Backspace or the decimal separator do not trigger an immediate write.
            if (e.KeyCode >= System.Windows.Forms.Keys.NumPad0 && e.KeyCode <= System.Windows.Forms.Keys.NumPad9 || e.KeyCode >= System.Windows.Forms.Keys.D0 && e.KeyCode <= System.Windows.Forms.Keys.D9)
            {
                // Pushes the editor value into the model on each digit key, so status reflects it
                // before the editor loses focus.
                numericLeistungEingabe.DataBindings[0].WriteValue();
                StatusInterface.UpdateStatus();
            }
        }
        private void numericLeistungEingabe_Validated(object sender, EventArgs e)
        {
            // The binding keeps its default validation-time update, so by Validated the value is
            // already in the model and only the status needs refreshing.
            StatusInterface.UpdateStatus();
        }
        private void treeVerbrauch_AfterSelect(object sender, SelectEventArgs e)
        {
            // Returns when nothing is selected and leaves the current detail view in place.
            if (treeVerbrauch.SelectedNodes.Count == 0) return;
            // Controls.Clear removes controls without disposing them, so cached ucLastabwurf
            // instances survive and can be added again later.
            panelDetails.Controls.Clear();
            panelDetails.Visible = false;
            if (treeVerbrauch.SelectedNodes[0].Level == 0)
            {
                // The root's total view is created anew on every selection and is not cached.
                panelDetails.Controls.Add(new ucGesamtVerbrauch(Presenter, verbrauchModel));
            }
            else
            {
                VerbrauchGruppe gruppe = treeVerbrauch.SelectedNodes[0].Tag as VerbrauchGruppe;
                if (gruppe != null && !lastabwurfControls.ContainsKey(gruppe))
                {
                    // Palette index 0 is used for the no-shedding group and 1 for shedding level
                    // 1. Any other group, such as Prio2, gets 2.
                    int index = gruppe.IsKeinLastabwurf ? 0 : gruppe.IsLastabwurf1 ? 1 : 2;
                    Color color = ModelClass.Instance.SystemData.OffGrid ? ColorsPV.Instance.StackedBarChartPalette[index] : System.Drawing.Color.White;
                    // One control per group is made on its first selection and kept in
                    // lastabwurfControls; LastabwurfControl_Changed serves as its change callback.
                    lastabwurfControls.Add(gruppe, new ucLastabwurf(Presenter, gruppe, color, new EventHandler(LastabwurfControl_Changed)));
                }
                panelDetails.Controls.Add(lastabwurfControls[gruppe]);
            }
            // After the clear the panel holds only the control just added, so index 0 is that
            // control.
            panelDetails.Controls[0].Dock = System.Windows.Forms.DockStyle.Fill;
            panelDetails.Visible = true;
            UpdateSummary(checkBoxLastabwurf.Checked);
        }
        private void LastabwurfControl_Changed(object sender, EventArgs e)
        {
            // Runs when a group's detail control reports a change, so the totals follow edits made
            // in the detail view.
            UpdateSummary(checkBoxLastabwurf.Checked);
        }
    }

}
