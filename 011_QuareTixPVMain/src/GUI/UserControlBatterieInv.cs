/*
 * Edits one battery inverter record through a tabbed form, with tabs for general data, AC,
 * generator, battery, efficiency and phases. The constructor builds the controls and lets
 * GuiConfig configure them. Callers must set ViewModel before calling Initialize, which reads it
 * throughout. Initialize takes each property name from the view model. It uses that name both to
 * fetch the label text from NumericEditViewModels and to bind the matching numeric editor. It then
 * plots the spline efficiency points in a scatter chart, fills the grid with the raw efficiency
 * points, sets the phase radio buttons and applies the read-only state to the controls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Linq.Expressions;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using Infragistics.Shared;
using Infragistics.UltraChart.Core.Layers;
using Infragistics.UltraChart.Core.Primitives;
using Infragistics.UltraChart.Data;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.Win.UltraWinChart;
using Infragistics.Win.UltraWinGrid;
using Binding = System.Windows.Forms.Binding;
using Label = System.Windows.Forms.Label;
using Infragistics.Win.UltraWinTabControl;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.Win.UltraWinEditors;
using Infragistics.UltraChart.Shared.Events;
using Infragistics.Win;
using System.Data;
using System.Linq.Expressions;
namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// User control that provides a view to edit a battery inverter (<see cref="DBBatterieInvViewModel"/>).
    /// </summary>
    public class UserControlBatterieInv : UserControl, IDbEditView<DBBatterieInvViewModel>
    {
        /// <summary>
        /// Dispose only disposes this container when it is non-null.
        /// </summary>
        IContainer components = null;

        /// <summary>
        /// Initializes a new instance of the <see cref="UserControlBatterieInv"/> class.
        /// </summary>
        public UserControlBatterieInv()
        {
            // InitializeComponent must run before GuiConfig.ConfigureControls, so that the
            // configuration sees every designer-created control.
            this.components = null;
            InitializeComponent();

            GuiConfig.Instance.ConfigureControls(this);
        }
        /// <summary>
        /// Gets or sets the active page within the control.
        /// </summary>
        /// <value>The active page.</value>
        public int ActivePage
        {
            // Returns the index of the selected tab in Tabs order: 0 general, 1 AC, 2 generator, 3
            // battery, 4 efficiency, 5 phases, as added in InitializeComponent.
            get { return this.tabControl.Tabs.IndexOf(this.tabControl.SelectedTab); }
            // The value is used directly as an index into Tabs, so it must lie between 0 and
            // Tabs.Count - 1.
            set { this.tabControl.SelectedTab = this.tabControl.Tabs[value]; }
        }
        /// <summary>
        /// Gets or sets the view model.
        /// </summary>
        /// <value>The view model.</value>
        public DBBatterieInvViewModel ViewModel { get; set; }
        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="UserControlBatterieInv"/> is readonly.
        /// </summary>
        /// <value><c>true</c> if readonly; otherwise, <c>false</c>.</value>
        private bool ReadOnly
        {
            // The getter reads the view model; the setter never stores the flag and only changes
            // the controls.
            get { return this.ViewModel.ReadOnly; }
            set
            {
                // Every control that GuiConfig.GetAllControls returns is disabled when value is
                // true and enabled when it is false. Labels are skipped, so they keep their
                // enabled look.
                var cols = GuiConfig.GetAllControls(this);
                foreach (var con in cols)
                {
                    if (con is Label) continue;

                    con.Enabled = ! value;

                }
            }
        }
        /// <summary>
        /// Adds the caller's control to the first tab, which InitializeComponent links to
        /// tabPageGeneral.
        /// </summary>
        public void AddAllgemeineDatenUC(UserControl uc)
        {
            // Tabs[0] is ultraTab1, whose TabPage is tabPageGeneral.
            this.tabControl.Tabs[0].TabPage.Controls.Add(uc);
        }
        /// <summary>
        /// Initializes this instance.
        /// </summary>
        public void Initialize()
        {
            // Reused for each field: the name from FieldName serves as the key into
            // NumericEditViewModels and as the binding's data member.
            string fdn;

            fdn = ViewModel.FieldName(t => t.AC_RatedVoltage);
            FieldDescriptionLabelBinding(this.labelAcRatedVoltage, fdn);
            EditControlBinding(this.editAcRatedVoltage, fdn);

            fdn = ViewModel.FieldName(t => t.AC_RatedPower_25C);
            FieldDescriptionLabelBinding(this.labelAcRatedPower, fdn);
            EditControlBinding(this.editAcRatedPower, fdn);


            fdn = ViewModel.FieldName(t => t.AC_MaxGenCurrent);
            FieldDescriptionLabelBinding(this.labelAcMaxGenCurrent, fdn);
            EditControlBinding(this.editAcMaxGenCurrent, fdn);

            fdn = ViewModel.FieldName(t => t.Batt_MaxInputVoltage);
            FieldDescriptionLabelBinding(this.labelBattMaxInputVoltage, fdn);
            EditControlBinding(this.editBattMaxInputVoltage, fdn);


            fdn = ViewModel.FieldName(t => t.Batt_MinInputVoltage);
            FieldDescriptionLabelBinding(this.labelBattMinInputVoltage, fdn);
            EditControlBinding(this.editBattMinInputVoltage, fdn);


            fdn = ViewModel.FieldName(t => t.Batt_RatedInputVoltage);
            FieldDescriptionLabelBinding(this.labelBattRatedInputVoltage, fdn);
            EditControlBinding(this.editBattRatedInputVoltage, fdn);


            fdn = ViewModel.FieldName(t => t.Batt_MaxCurrent);
            FieldDescriptionLabelBinding(this.labelBattMaxCurrent, fdn);
            EditControlBinding(this.editBattMaxCurrent, fdn);


            fdn = ViewModel.FieldName(t => t.Consumption_WithoutLast);
            FieldDescriptionLabelBinding(this.labelConsumptionWithoutLoad, fdn);
            EditControlBinding(this.editConsumptionWithoutLoad, fdn);

            fdn = ViewModel.FieldName(t => t.Consumption_Standby);
            FieldDescriptionLabelBinding(this.labelConsumptionStandby, fdn);
            EditControlBinding(this.editConsumptionStandby, fdn);


            fdn = ViewModel.FieldName(t => t.AC_30MinPower);
            FieldDescriptionLabelBinding(this.labelAc30MinPower, fdn);
            EditControlBinding(this.editAc30MinPower, fdn);


            fdn = ViewModel.FieldName(t => t.AC_60MinPower);
            FieldDescriptionLabelBinding(this.labelAc60MinPower, fdn);
            EditControlBinding(this.editAc60MinPower, fdn);


            // The three phase-capability flags get only a description label here; their values are
            // shown through the radio pairs set at the end of Initialize.
            fdn = ViewModel.FieldName(t => t.Can1PhaseSystems);
            FieldDescriptionLabelBinding(this.labelCan1Phase, fdn);

            fdn = ViewModel.FieldName(t => t.Can2PhaseSystems);
            FieldDescriptionLabelBinding(this.labelCan2Phase, fdn);

            fdn = ViewModel.FieldName(t => t.Can3PhaseSystems);
            FieldDescriptionLabelBinding(this.labelCan3Phase, fdn);

            fdn = ViewModel.FieldName(t => t.MaxNumberParallel1Phase);
            FieldDescriptionLabelBinding(this.labelMaxParallel1Phase, fdn);
            EditControlBinding(this.editMaxParallel1Phase, fdn);
            
            fdn = ViewModel.FieldName(t => t.MaxNumberParallel2Phase);
            FieldDescriptionLabelBinding(this.labelMaxParallel2Phase, fdn);
            EditControlBinding(this.editMaxParallel2Phase, fdn);

            fdn = ViewModel.FieldName(t => t.MaxNumberParallel3Phase);
            FieldDescriptionLabelBinding(this.labelMaxParallel3Phase, fdn);
            EditControlBinding(this.editMaxParallel3Phase, fdn);

            // Picks the spline point with the lowest efficiency (Value2); OrderBy is stable, so a
            // tie keeps the earlier point. Initialize needs at least one spline point, because
            // epMin.Value2 is read below.
            TupelViewModel<double, double> epMin = ViewModel.EfficiencyPointsSpline.Select(o => o).OrderBy(f => f.Value2).FirstOrDefault();
            

            // Axes and titles are configured first, then the data is bound, and only after that
            // are the palette and axis ranges set.
            this.ConfigureChart();

            this.FillChartData();

            this.chartEfficiency.ColorModel.CustomPalette = ColorsPV.Instance.CustomChartPalette;

            // These ranges take effect because InitializeComponent sets RangeType to Custom on
            // both axes. Example: spline efficiencies of 88, 92 and 95 give X from 0 to 100 and Y
            // from 88 to 100.
            this.chartEfficiency.Axis.X.RangeMin = 0;
            this.chartEfficiency.Axis.X.RangeMax = 100;
            this.chartEfficiency.Axis.Y.RangeMin = epMin.Value2;
            this.chartEfficiency.Axis.Y.RangeMax = 100;

            fdn = ViewModel.FieldName(t => t.ActivePage);
            // Links the control's ActivePage property to the view model's ActivePage field under
            // the name FieldName returns.
            this.DataBindings.Add(new Binding("ActivePage", ViewModel, fdn));

            // Runs after every binding is added, so the disabled state covers the editors bound
            // above.
            this.ReadOnly = ViewModel.ReadOnly;
            
            // Assigning DataSource raises the grid's InitializeLayout, so
            // GridEfficiency_InitializeLayout runs here, before the header captions below are set.
            this.gridEfficiency.DataSource = ViewModel.EfficiencyPoints;
            // Needs at least two columns in band 0; each header is the resource text with " (%)"
            // appended.
            this.gridEfficiency.DisplayLayout.Bands[0].Columns[0].Header.Caption = Resources.RS_Auslastung + " (%)";
            this.gridEfficiency.DisplayLayout.Bands[0].Columns[1].Header.Caption = Resources.RS_Wirkungsgrad + " (%)";


            // Each Yes/No pair mirrors one boolean, so exactly one button of each pair ends up
            // checked.
            this.radio1PhaseNo.Checked = (!ViewModel.Can1PhaseSystems);
            this.radio1PhaseYes.Checked = ViewModel.Can1PhaseSystems;

            this.radio2PhaseYes.Checked = ViewModel.Can2PhaseSystems;
            this.radio2PhaseNo.Checked = (!ViewModel.Can2PhaseSystems);

            this.radio3PhaseYes.Checked = ViewModel.Can3PhaseSystems;
            this.radio3PhaseNo.Checked = (!ViewModel.Can3PhaseSystems);
        }
        /// <summary>
        /// Configures axes and titles of the efficiency chart.
        /// </summary>
        private void ConfigureChart()
        {
            // Titles are made visible and centered here; the bottom title also gets a margin of 2
            // on every side.
            this.chartEfficiency.Axis.X.TickmarkStyle = AxisTickStyle.Smart;
            this.chartEfficiency.Axis.Y.NumericAxisType = NumericAxisType.Linear;
            this.chartEfficiency.Axis.X.Visible = true;
            this.chartEfficiency.TitleLeft.Visible = true;
            this.chartEfficiency.TitleBottom.Visible = true;
            this.chartEfficiency.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.TitleBottom.Margins.Bottom = 2;
            this.chartEfficiency.TitleBottom.Margins.Top = 2;
            this.chartEfficiency.TitleBottom.Margins.Left = 2;
            this.chartEfficiency.TitleBottom.Margins.Right = 2;
        }
        /// <summary>
        /// Fills the efficiency chart with the spline points of the view model.
        /// </summary>
        private void FillChartData()
        {
            // Replaces the LineChart type set in InitializeComponent, so both the LineData and
            // ScatterData sources below apply.
            this.chartEfficiency.ChartType = ChartType.ScatterLineChart;

            // The line table gets no columns or rows, so the points all come from scatterTable.
            System.Data.DataTable lineTable = new System.Data.DataTable();
            System.Data.DataTable scatterTable = new System.Data.DataTable();
            scatterTable.Columns.Add("", typeof(double));
            scatterTable.Columns.Add("", typeof(double));

            // One scatter row per spline point: column 0 holds X (Value1) and column 1 holds the
            // efficiency passed through Round(2).
            foreach (TupelViewModel<double, double> point in ViewModel.EfficiencyPointsSpline)
            {
                TupelViewModel<double, double> current = point;
                // Looks up the first spline point with the same Value1. If none is found, the row
                // uses X = 0; otherwise it uses the point's own Value1.
                if (ViewModel.EfficiencyPointsSpline.FirstOrDefault(ep => ep.Value1.Equals(current.Value1)) == null)
                {
                    scatterTable.Rows.Add(new object[] { 0, current.Value2.Round(2) });
                }
                else
                {
                    scatterTable.Rows.Add(new object[] { current.Value1, current.Value2.Round(2) });
                }
            }

            this.chartEfficiency.ScatterLineChart.LineData.DataSource = lineTable;
            this.chartEfficiency.ScatterLineChart.LineData.SwapRowsAndColumns = true;
            this.chartEfficiency.ScatterLineChart.LineData.DataBind();
            this.chartEfficiency.ScatterLineChart.ScatterData.DataSource = scatterTable;
            this.chartEfficiency.ScatterLineChart.ScatterData.DataBind();
            // ColumnX and ColumnY select the two scatterTable columns by index, so their order
            // must match the rows added above.
            this.chartEfficiency.ScatterLineChart.Scatter.ColumnX = 0;
            this.chartEfficiency.ScatterLineChart.Scatter.ColumnY = 1;
            this.chartEfficiency.Data.DataBind();

            // Hides the secondary Y axis and collapses X2 to zero extent, so only the primary axes
            // take space.
            this.chartEfficiency.Axis.Y2.Visible = false;
            this.chartEfficiency.Axis.X2.Extent = 0;
            // A custom tooltip style with an empty format string.
            this.chartEfficiency.Tooltips.Format = TooltipStyle.Custom;
            this.chartEfficiency.Tooltips.FormatString = "";
            this.chartEfficiency.ScatterLineChart.Scatter.Icon = SymbolIcon.Circle;
            this.chartEfficiency.ScatterLineChart.Scatter.IconSize = SymbolIconSize.Small;
        }
        /// <summary>
        /// Binding of the field description label of the data binding field.
        /// </summary>
        /// <param name="label">The label.</param>
        /// <param name="fieldName">Name of the data binding field.</param>
        private void FieldDescriptionLabelBinding(Label label, string fieldName)
        {
            // Stays empty when the lookup fails, so the label is cleared rather than keeping its
            // designer text.
            string fieldText = "";
            try
            {
                // Any exception from the lookup, such as a name missing from
                // NumericEditViewModels, is caught below and reported in a message box.
                fieldText = ViewModel.NumericEditViewModels[fieldName].FieldDescriptionWithUnit;
            }
            catch
            {
                MessageBox.Show("Invalid field name for view model: " + fieldName);
            }
            label.Text = fieldText;
        }
        /// <summary>
        /// Binding of the edit control to the data binding field.
        /// </summary>
        /// <param name="editField">The edit field.</param>
        /// <param name="fieldName">Name of the data binding field.</param>
        private void EditControlBinding(UltraNumericEditor editField, string fieldName)
        {
            try
            {
                // Binds the editor's Value to the named view model member. If Add throws for that
                // name, the catch shows a message naming the editor and the field, and the editor
                // is left unbound.
                editField.DataBindings.Add(new Binding("Value", ViewModel, fieldName));
            }
            catch
            {
                MessageBox.Show("Invalid field name for view model (" + editField.Name + "): " + fieldName);
            }
        }
        #region Redundanz1

        /// <summary>
        /// Handles the InitializeLayout event of the efficiency grid.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The event arguments.</param>
        private void GridEfficiency_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // Runs each time the grid builds its layout. These values replace the designer's
            // settings for the same properties: cell borders become None instead of Dotted, and
            // the header style becomes WindowsVista instead of WindowsXPCommand.
            this.gridEfficiency.DisplayLayout.Bands[0].Columns[0].Layout.Override.RowSelectorAppearance.BackColor = ColorsPV.Instance.Selection;
            this.gridEfficiency.DisplayLayout.Bands[0].Columns[0].Layout.Override.SelectedCellAppearance.BackColor = ColorsPV.Instance.Selection;
            this.gridEfficiency.DisplayLayout.Bands[0].Columns[0].Layout.Override.SelectedRowAppearance.BackColor = ColorsPV.Instance.Selection;

            this.gridEfficiency.DisplayLayout.Bands[0].Columns[0].Layout.Override.RowEditTemplateUIType = RowEditTemplateUIType.Default;
           
            this.gridEfficiency.DisplayLayout.BorderStyle = UIElementBorderStyle.Solid;
            this.gridEfficiency.DisplayLayout.CaptionVisible = DefaultableBoolean.False;
            // Users may add rows but not delete them; existing cells stay editable.
            this.gridEfficiency.DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes;
            this.gridEfficiency.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
            this.gridEfficiency.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            this.gridEfficiency.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.None;
            this.gridEfficiency.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Dotted;
            this.gridEfficiency.DisplayLayout.Override.BorderStyleTemplateAddRow = UIElementBorderStyle.None;
            this.gridEfficiency.DisplayLayout.Override.HeaderStyle = HeaderStyle.WindowsVista;
        }
        #endregion
        protected override void Dispose(bool disposing)
        {
            // Managed components are disposed only on an explicit Dispose, not during
            // finalization.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
        #region Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlBatterieInv));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement1 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.GradientEffect gradientEffect1 = new Infragistics.UltraChart.Resources.Appearance.GradientEffect();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab5 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab6 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.tabPageGeneral = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tabPageAc = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutAc = new System.Windows.Forms.TableLayoutPanel();
            this.labelAcRatedVoltage = new System.Windows.Forms.Label();
            this.labelAcRatedPower = new System.Windows.Forms.Label();
            this.labelAc30MinPower = new System.Windows.Forms.Label();
            this.labelAc60MinPower = new System.Windows.Forms.Label();
            this.editAcRatedVoltage = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editAcRatedPower = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editAc30MinPower = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editAc60MinPower = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tabPageGenerator = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutGenerator = new System.Windows.Forms.TableLayoutPanel();
            this.labelAcMaxGenCurrent = new System.Windows.Forms.Label();
            this.editAcMaxGenCurrent = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tabPageBattery = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutBattery = new System.Windows.Forms.TableLayoutPanel();
            this.labelBattMaxInputVoltage = new System.Windows.Forms.Label();
            this.labelBattMinInputVoltage = new System.Windows.Forms.Label();
            this.labelBattRatedInputVoltage = new System.Windows.Forms.Label();
            this.labelBattMaxCurrent = new System.Windows.Forms.Label();
            this.editBattMaxInputVoltage = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editBattMinInputVoltage = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editBattRatedInputVoltage = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editBattMaxCurrent = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tabPageEfficiency = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutEfficiency = new System.Windows.Forms.TableLayoutPanel();
            this.gridEfficiency = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.chartEfficiency = new Infragistics.Win.UltraWinChart.UltraChart();
            this.labelConsumptionWithoutLoad = new System.Windows.Forms.Label();
            this.labelConsumptionStandby = new System.Windows.Forms.Label();
            this.editConsumptionWithoutLoad = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editConsumptionStandby = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tabPagePhases = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutPhases = new System.Windows.Forms.TableLayoutPanel();
            this.labelCan1Phase = new System.Windows.Forms.Label();
            this.labelMaxParallel1Phase = new System.Windows.Forms.Label();
            this.labelCan2Phase = new System.Windows.Forms.Label();
            this.labelMaxParallel2Phase = new System.Windows.Forms.Label();
            this.labelMaxParallel3Phase = new System.Windows.Forms.Label();
            this.editMaxParallel3Phase = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tableLayout1Phase = new System.Windows.Forms.TableLayoutPanel();
            this.radio1PhaseNo = new System.Windows.Forms.RadioButton();
            this.radio1PhaseYes = new System.Windows.Forms.RadioButton();
            this.tableLayout2Phase = new System.Windows.Forms.TableLayoutPanel();
            this.radio2PhaseNo = new System.Windows.Forms.RadioButton();
            this.radio2PhaseYes = new System.Windows.Forms.RadioButton();
            this.labelCan3Phase = new System.Windows.Forms.Label();
            this.tableLayout3Phase = new System.Windows.Forms.TableLayoutPanel();
            this.radio3PhaseNo = new System.Windows.Forms.RadioButton();
            this.radio3PhaseYes = new System.Windows.Forms.RadioButton();
            this.editMaxParallel2Phase = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.editMaxParallel1Phase = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.tabControl = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.tabSharedControlsPage = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.tabPageAc.SuspendLayout();
            this.tableLayoutAc.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editAcRatedVoltage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAcRatedPower)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAc30MinPower)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAc60MinPower)).BeginInit();
            this.tabPageGenerator.SuspendLayout();
            this.tableLayoutGenerator.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editAcMaxGenCurrent)).BeginInit();
            this.tabPageBattery.SuspendLayout();
            this.tableLayoutBattery.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editBattMaxInputVoltage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editBattMinInputVoltage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editBattRatedInputVoltage)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editBattMaxCurrent)).BeginInit();
            this.tabPageEfficiency.SuspendLayout();
            this.tableLayoutEfficiency.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridEfficiency)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.chartEfficiency)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editConsumptionWithoutLoad)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editConsumptionStandby)).BeginInit();
            this.tabPagePhases.SuspendLayout();
            this.tableLayoutPhases.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editMaxParallel3Phase)).BeginInit();
            this.tableLayout1Phase.SuspendLayout();
            this.tableLayout2Phase.SuspendLayout();
            this.tableLayout3Phase.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editMaxParallel2Phase)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.editMaxParallel1Phase)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabPageGeneral
            // 
            resources.ApplyResources(this.tabPageGeneral, "tabPageGeneral");
            this.tabPageGeneral.Name = "tabPageGeneral";
            // 
            // tabPageAc
            // 
            this.tabPageAc.Controls.Add(this.tableLayoutAc);
            resources.ApplyResources(this.tabPageAc, "tabPageAc");
            this.tabPageAc.Name = "tabPageAc";
            // 
            // tableLayoutAc
            // 
            resources.ApplyResources(this.tableLayoutAc, "tableLayoutAc");
            this.tableLayoutAc.Controls.Add(this.labelAcRatedVoltage, 1, 1);
            this.tableLayoutAc.Controls.Add(this.labelAcRatedPower, 1, 2);
            this.tableLayoutAc.Controls.Add(this.labelAc30MinPower, 1, 3);
            this.tableLayoutAc.Controls.Add(this.labelAc60MinPower, 1, 4);
            this.tableLayoutAc.Controls.Add(this.editAcRatedVoltage, 2, 1);
            this.tableLayoutAc.Controls.Add(this.editAcRatedPower, 2, 2);
            this.tableLayoutAc.Controls.Add(this.editAc30MinPower, 2, 3);
            this.tableLayoutAc.Controls.Add(this.editAc60MinPower, 2, 4);
            this.tableLayoutAc.Name = "tableLayoutAc";
            // 
            // labelAcRatedVoltage
            // 
            resources.ApplyResources(this.labelAcRatedVoltage, "labelAcRatedVoltage");
            this.labelAcRatedVoltage.Name = "labelAcRatedVoltage";
            // 
            // labelAcRatedPower
            // 
            resources.ApplyResources(this.labelAcRatedPower, "labelAcRatedPower");
            this.labelAcRatedPower.Name = "labelAcRatedPower";
            // 
            // labelAc30MinPower
            // 
            resources.ApplyResources(this.labelAc30MinPower, "labelAc30MinPower");
            this.labelAc30MinPower.Name = "labelAc30MinPower";
            // 
            // labelAc60MinPower
            // 
            resources.ApplyResources(this.labelAc60MinPower, "labelAc60MinPower");
            this.labelAc60MinPower.Name = "labelAc60MinPower";
            // 
            // editAcRatedVoltage
            // 
            resources.ApplyResources(this.editAcRatedVoltage, "editAcRatedVoltage");
            this.editAcRatedVoltage.Name = "editAcRatedVoltage";
            // 
            // editAcRatedPower
            // 
            resources.ApplyResources(this.editAcRatedPower, "editAcRatedPower");
            this.editAcRatedPower.Name = "editAcRatedPower";
            // 
            // editAc30MinPower
            // 
            resources.ApplyResources(this.editAc30MinPower, "editAc30MinPower");
            this.editAc30MinPower.Name = "editAc30MinPower";
            // 
            // editAc60MinPower
            // 
            resources.ApplyResources(this.editAc60MinPower, "editAc60MinPower");
            this.editAc60MinPower.Name = "editAc60MinPower";
            // 
            // tabPageGenerator
            // 
            this.tabPageGenerator.Controls.Add(this.tableLayoutGenerator);
            resources.ApplyResources(this.tabPageGenerator, "tabPageGenerator");
            this.tabPageGenerator.Name = "tabPageGenerator";
            // 
            // tableLayoutGenerator
            // 
            resources.ApplyResources(this.tableLayoutGenerator, "tableLayoutGenerator");
            this.tableLayoutGenerator.Controls.Add(this.labelAcMaxGenCurrent, 1, 1);
            this.tableLayoutGenerator.Controls.Add(this.editAcMaxGenCurrent, 2, 1);
            this.tableLayoutGenerator.Name = "tableLayoutGenerator";
            // 
            // labelAcMaxGenCurrent
            // 
            resources.ApplyResources(this.labelAcMaxGenCurrent, "labelAcMaxGenCurrent");
            this.labelAcMaxGenCurrent.Name = "labelAcMaxGenCurrent";
            // 
            // editAcMaxGenCurrent
            // 
            resources.ApplyResources(this.editAcMaxGenCurrent, "editAcMaxGenCurrent");
            this.editAcMaxGenCurrent.Name = "editAcMaxGenCurrent";
            // 
            // tabPageBattery
            // 
            this.tabPageBattery.Controls.Add(this.tableLayoutBattery);
            resources.ApplyResources(this.tabPageBattery, "tabPageBattery");
            this.tabPageBattery.Name = "tabPageBattery";
            // 
            // tableLayoutBattery
            // 
            resources.ApplyResources(this.tableLayoutBattery, "tableLayoutBattery");
            this.tableLayoutBattery.Controls.Add(this.labelBattMaxInputVoltage, 1, 1);
            this.tableLayoutBattery.Controls.Add(this.labelBattMinInputVoltage, 1, 2);
            this.tableLayoutBattery.Controls.Add(this.labelBattRatedInputVoltage, 1, 3);
            this.tableLayoutBattery.Controls.Add(this.labelBattMaxCurrent, 1, 4);
            this.tableLayoutBattery.Controls.Add(this.editBattMaxInputVoltage, 2, 1);
            this.tableLayoutBattery.Controls.Add(this.editBattMinInputVoltage, 2, 2);
            this.tableLayoutBattery.Controls.Add(this.editBattRatedInputVoltage, 2, 3);
            this.tableLayoutBattery.Controls.Add(this.editBattMaxCurrent, 2, 4);
            this.tableLayoutBattery.Name = "tableLayoutBattery";
            // 
            // labelBattMaxInputVoltage
            // 
            resources.ApplyResources(this.labelBattMaxInputVoltage, "labelBattMaxInputVoltage");
            this.labelBattMaxInputVoltage.Name = "labelBattMaxInputVoltage";
            // 
            // labelBattMinInputVoltage
            // 
            resources.ApplyResources(this.labelBattMinInputVoltage, "labelBattMinInputVoltage");
            this.labelBattMinInputVoltage.Name = "labelBattMinInputVoltage";
            // 
            // labelBattRatedInputVoltage
            // 
            resources.ApplyResources(this.labelBattRatedInputVoltage, "labelBattRatedInputVoltage");
            this.labelBattRatedInputVoltage.Name = "labelBattRatedInputVoltage";
            // 
            // labelBattMaxCurrent
            // 
            resources.ApplyResources(this.labelBattMaxCurrent, "labelBattMaxCurrent");
            this.labelBattMaxCurrent.Name = "labelBattMaxCurrent";
            // 
            // editBattMaxInputVoltage
            // 
            resources.ApplyResources(this.editBattMaxInputVoltage, "editBattMaxInputVoltage");
            this.editBattMaxInputVoltage.Name = "editBattMaxInputVoltage";
            // 
            // editBattMinInputVoltage
            // 
            resources.ApplyResources(this.editBattMinInputVoltage, "editBattMinInputVoltage");
            this.editBattMinInputVoltage.Name = "editBattMinInputVoltage";
            // 
            // editBattRatedInputVoltage
            // 
            resources.ApplyResources(this.editBattRatedInputVoltage, "editBattRatedInputVoltage");
            this.editBattRatedInputVoltage.Name = "editBattRatedInputVoltage";
            // 
            // editBattMaxCurrent
            // 
            resources.ApplyResources(this.editBattMaxCurrent, "editBattMaxCurrent");
            this.editBattMaxCurrent.Name = "editBattMaxCurrent";
            // 
            // tabPageEfficiency
            // 
            this.tabPageEfficiency.Controls.Add(this.tableLayoutEfficiency);
            resources.ApplyResources(this.tabPageEfficiency, "tabPageEfficiency");
            this.tabPageEfficiency.Name = "tabPageEfficiency";
            // 
            // tableLayoutEfficiency
            // 
            resources.ApplyResources(this.tableLayoutEfficiency, "tableLayoutEfficiency");
            this.tableLayoutEfficiency.Controls.Add(this.gridEfficiency, 3, 4);
            this.tableLayoutEfficiency.Controls.Add(this.chartEfficiency, 1, 4);
            this.tableLayoutEfficiency.Controls.Add(this.labelConsumptionWithoutLoad, 1, 1);
            this.tableLayoutEfficiency.Controls.Add(this.labelConsumptionStandby, 1, 2);
            this.tableLayoutEfficiency.Controls.Add(this.editConsumptionWithoutLoad, 2, 1);
            this.tableLayoutEfficiency.Controls.Add(this.editConsumptionStandby, 2, 2);
            this.tableLayoutEfficiency.Name = "tableLayoutEfficiency";
            this.tableLayoutEfficiency.SetColumnSpan(this.gridEfficiency, 2);
            // 
            // gridEfficiency
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Appearance = appearance1;
            this.gridEfficiency.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.gridEfficiency.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gridEfficiency.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gridEfficiency.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.ExtendFirstCell;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.gridEfficiency.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.gridEfficiency.DisplayLayout.MaxColScrollRegions = 1;
            this.gridEfficiency.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.gridEfficiency.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes;
            this.gridEfficiency.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.gridEfficiency.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.gridEfficiency.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.gridEfficiency.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gridEfficiency.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.gridEfficiency.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gridEfficiency.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.CellAppearance = appearance8;
            this.gridEfficiency.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gridEfficiency.DisplayLayout.Override.CellPadding = 0;
            this.gridEfficiency.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.gridEfficiency.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.gridEfficiency.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            this.gridEfficiency.DisplayLayout.Override.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.OnlyWhenSorted;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            resources.ApplyResources(appearance11, "appearance11");
            appearance11.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.RowAppearance = appearance11;
            this.gridEfficiency.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.HideFilteredOutRows;
            this.gridEfficiency.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.gridEfficiency.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.gridEfficiency.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.gridEfficiency.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            resources.ApplyResources(appearance12, "appearance12");
            appearance12.ForceApplyResources = "FontData";
            this.gridEfficiency.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.gridEfficiency.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gridEfficiency.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.gridEfficiency, "gridEfficiency");
            this.gridEfficiency.Name = "gridEfficiency";
            this.tableLayoutEfficiency.SetRowSpan(this.gridEfficiency, 2);
            this.gridEfficiency.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.GridEfficiency_InitializeLayout);
            // 
            // chartEfficiency
            // 
            this.chartEfficiency.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart;
            this.chartEfficiency.Axis.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            paintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement1.Fill = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            this.chartEfficiency.Axis.PE = paintElement1;
            this.chartEfficiency.Axis.X.Extent = 25;
            this.chartEfficiency.Axis.X.Labels.Flip = true;
            this.chartEfficiency.Axis.X.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.X.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.chartEfficiency.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartEfficiency.Axis.X.Labels.OrientationAngle = 180;
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.FormatString = "";
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartEfficiency.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.X.LineThickness = 1;
            this.chartEfficiency.Axis.X.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartEfficiency.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.X.MajorGridLines.Visible = true;
            this.chartEfficiency.Axis.X.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartEfficiency.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.X.MinorGridLines.Visible = false;
            this.chartEfficiency.Axis.X.RangeMax = 100D;
            this.chartEfficiency.Axis.X.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.chartEfficiency.Axis.X.Visible = true;
            this.chartEfficiency.Axis.X2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray;
            this.chartEfficiency.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartEfficiency.Axis.X2.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.chartEfficiency.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.FormatString = "";
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartEfficiency.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.X2.Labels.Visible = false;
            this.chartEfficiency.Axis.X2.LineThickness = 1;
            this.chartEfficiency.Axis.X2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartEfficiency.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.X2.MajorGridLines.Visible = true;
            this.chartEfficiency.Axis.X2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartEfficiency.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.X2.MinorGridLines.Visible = false;
            this.chartEfficiency.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartEfficiency.Axis.X2.Visible = false;
            this.chartEfficiency.Axis.Y.Extent = 23;
            this.chartEfficiency.Axis.Y.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartEfficiency.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.chartEfficiency.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.FormatString = "";
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Y.LineThickness = 1;
            this.chartEfficiency.Axis.Y.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartEfficiency.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Y.MajorGridLines.Visible = true;
            this.chartEfficiency.Axis.Y.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartEfficiency.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Y.MinorGridLines.Visible = false;
            this.chartEfficiency.Axis.Y.RangeMax = 100D;
            this.chartEfficiency.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.chartEfficiency.Axis.Y.TickmarkInterval = 10D;
            this.chartEfficiency.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartEfficiency.Axis.Y.Visible = true;
            this.chartEfficiency.Axis.Y2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray;
            this.chartEfficiency.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.chartEfficiency.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.FormatString = "";
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Y2.Labels.Visible = false;
            this.chartEfficiency.Axis.Y2.LineThickness = 1;
            this.chartEfficiency.Axis.Y2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartEfficiency.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Y2.MajorGridLines.Visible = true;
            this.chartEfficiency.Axis.Y2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartEfficiency.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Y2.MinorGridLines.Visible = false;
            this.chartEfficiency.Axis.Y2.TickmarkInterval = 40D;
            this.chartEfficiency.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartEfficiency.Axis.Y2.Visible = false;
            this.chartEfficiency.Axis.Z.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.Z.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.chartEfficiency.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Z.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Z.Labels.Visible = false;
            this.chartEfficiency.Axis.Z.LineThickness = 1;
            this.chartEfficiency.Axis.Z.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartEfficiency.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Z.MajorGridLines.Visible = true;
            this.chartEfficiency.Axis.Z.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartEfficiency.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Z.MinorGridLines.Visible = false;
            this.chartEfficiency.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartEfficiency.Axis.Z.Visible = false;
            this.chartEfficiency.Axis.Z2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray;
            this.chartEfficiency.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.Z2.Labels.ItemFormatString = "<DATA_VALUE:#>";
            this.chartEfficiency.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Z2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.chartEfficiency.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.chartEfficiency.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartEfficiency.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartEfficiency.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartEfficiency.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.Axis.Z2.Labels.Visible = false;
            this.chartEfficiency.Axis.Z2.LineThickness = 1;
            this.chartEfficiency.Axis.Z2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartEfficiency.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Z2.MajorGridLines.Visible = true;
            this.chartEfficiency.Axis.Z2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartEfficiency.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartEfficiency.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartEfficiency.Axis.Z2.MinorGridLines.Visible = false;
            this.chartEfficiency.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartEfficiency.Axis.Z2.Visible = false;
            resources.ApplyResources(this.chartEfficiency, "chartEfficiency");
            this.chartEfficiency.Border.Color = System.Drawing.Color.Transparent;
            this.chartEfficiency.ColorModel.AlphaLevel = ((byte)(150));
            this.chartEfficiency.ColorModel.ColorBegin = System.Drawing.Color.Pink;
            this.chartEfficiency.ColorModel.ColorEnd = System.Drawing.Color.DarkRed;
            this.chartEfficiency.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear;
            this.tableLayoutEfficiency.SetColumnSpan(this.chartEfficiency, 2);
            this.chartEfficiency.Effects.Effects.Add(gradientEffect1);
            this.chartEfficiency.Name = "chartEfficiency";
            this.tableLayoutEfficiency.SetRowSpan(this.chartEfficiency, 2);
            this.chartEfficiency.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.TitleBottom.Text = resources.GetString("chartEfficiency.TitleBottom.Text");
            this.chartEfficiency.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.TitleLeft.Text = resources.GetString("chartEfficiency.TitleLeft.Text");
            this.chartEfficiency.TitleLeft.Visible = true;
            this.chartEfficiency.TitleTop.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartEfficiency.TitleTop.Text = resources.GetString("chartEfficiency.TitleTop.Text");
            this.chartEfficiency.TitleTop.Visible = false;
            this.chartEfficiency.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray;
            this.chartEfficiency.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray;
            // 
            // labelConsumptionWithoutLoad
            // 
            resources.ApplyResources(this.labelConsumptionWithoutLoad, "labelConsumptionWithoutLoad");
            this.labelConsumptionWithoutLoad.Name = "labelConsumptionWithoutLoad";
            // 
            // labelConsumptionStandby
            // 
            resources.ApplyResources(this.labelConsumptionStandby, "labelConsumptionStandby");
            this.labelConsumptionStandby.Name = "labelConsumptionStandby";
            // 
            // editConsumptionWithoutLoad
            // 
            resources.ApplyResources(this.editConsumptionWithoutLoad, "editConsumptionWithoutLoad");
            this.editConsumptionWithoutLoad.Name = "editConsumptionWithoutLoad";
            // 
            // editConsumptionStandby
            // 
            resources.ApplyResources(this.editConsumptionStandby, "editConsumptionStandby");
            this.editConsumptionStandby.Name = "editConsumptionStandby";
            // 
            // tabPagePhases
            // 
            this.tabPagePhases.Controls.Add(this.tableLayoutPhases);
            resources.ApplyResources(this.tabPagePhases, "tabPagePhases");
            this.tabPagePhases.Name = "tabPagePhases";
            // 
            // tableLayoutPhases
            // 
            resources.ApplyResources(this.tableLayoutPhases, "tableLayoutPhases");
            this.tableLayoutPhases.Controls.Add(this.labelCan1Phase, 1, 1);
            this.tableLayoutPhases.Controls.Add(this.labelMaxParallel1Phase, 1, 2);
            this.tableLayoutPhases.Controls.Add(this.labelCan2Phase, 1, 3);
            this.tableLayoutPhases.Controls.Add(this.labelMaxParallel2Phase, 1, 4);
            this.tableLayoutPhases.Controls.Add(this.labelMaxParallel3Phase, 1, 6);
            this.tableLayoutPhases.Controls.Add(this.editMaxParallel3Phase, 2, 6);
            this.tableLayoutPhases.Controls.Add(this.tableLayout1Phase, 2, 1);
            this.tableLayoutPhases.Controls.Add(this.tableLayout2Phase, 2, 3);
            this.tableLayoutPhases.Controls.Add(this.labelCan3Phase, 1, 5);
            this.tableLayoutPhases.Controls.Add(this.tableLayout3Phase, 2, 5);
            this.tableLayoutPhases.Controls.Add(this.editMaxParallel2Phase, 2, 4);
            this.tableLayoutPhases.Controls.Add(this.editMaxParallel1Phase, 2, 2);
            this.tableLayoutPhases.Name = "tableLayoutPhases";
            // 
            // labelCan1Phase
            // 
            resources.ApplyResources(this.labelCan1Phase, "labelCan1Phase");
            this.labelCan1Phase.Name = "labelCan1Phase";
            // 
            // labelMaxParallel1Phase
            // 
            resources.ApplyResources(this.labelMaxParallel1Phase, "labelMaxParallel1Phase");
            this.labelMaxParallel1Phase.Name = "labelMaxParallel1Phase";
            // 
            // labelCan2Phase
            // 
            resources.ApplyResources(this.labelCan2Phase, "labelCan2Phase");
            this.labelCan2Phase.Name = "labelCan2Phase";
            // 
            // labelMaxParallel2Phase
            // 
            resources.ApplyResources(this.labelMaxParallel2Phase, "labelMaxParallel2Phase");
            this.labelMaxParallel2Phase.Name = "labelMaxParallel2Phase";
            // 
            // labelMaxParallel3Phase
            // 
            resources.ApplyResources(this.labelMaxParallel3Phase, "labelMaxParallel3Phase");
            this.labelMaxParallel3Phase.Name = "labelMaxParallel3Phase";
            // 
            // editMaxParallel3Phase
            // 
            resources.ApplyResources(this.editMaxParallel3Phase, "editMaxParallel3Phase");
            this.editMaxParallel3Phase.Name = "editMaxParallel3Phase";
            // 
            // tableLayout1Phase
            // 
            resources.ApplyResources(this.tableLayout1Phase, "tableLayout1Phase");
            this.tableLayoutPhases.SetColumnSpan(this.tableLayout1Phase, 2);
            this.tableLayout1Phase.Controls.Add(this.radio1PhaseNo, 0, 0);
            this.tableLayout1Phase.Controls.Add(this.radio1PhaseYes, 0, 0);
            this.tableLayout1Phase.Name = "tableLayout1Phase";
            // 
            // radio1PhaseNo
            // 
            resources.ApplyResources(this.radio1PhaseNo, "radio1PhaseNo");
            this.radio1PhaseNo.Name = "radio1PhaseNo";
            this.radio1PhaseNo.TabStop = true;
            this.radio1PhaseNo.UseVisualStyleBackColor = true;
            // 
            // radio1PhaseYes
            // 
            resources.ApplyResources(this.radio1PhaseYes, "radio1PhaseYes");
            this.radio1PhaseYes.Name = "radio1PhaseYes";
            this.radio1PhaseYes.TabStop = true;
            this.radio1PhaseYes.UseVisualStyleBackColor = true;
            // 
            // tableLayout2Phase
            // 
            resources.ApplyResources(this.tableLayout2Phase, "tableLayout2Phase");
            this.tableLayoutPhases.SetColumnSpan(this.tableLayout2Phase, 2);
            this.tableLayout2Phase.Controls.Add(this.radio2PhaseNo, 0, 0);
            this.tableLayout2Phase.Controls.Add(this.radio2PhaseYes, 0, 0);
            this.tableLayout2Phase.Name = "tableLayout2Phase";
            // 
            // radio2PhaseNo
            // 
            resources.ApplyResources(this.radio2PhaseNo, "radio2PhaseNo");
            this.radio2PhaseNo.Name = "radio2PhaseNo";
            this.radio2PhaseNo.TabStop = true;
            this.radio2PhaseNo.UseVisualStyleBackColor = true;
            // 
            // radio2PhaseYes
            // 
            resources.ApplyResources(this.radio2PhaseYes, "radio2PhaseYes");
            this.radio2PhaseYes.Name = "radio2PhaseYes";
            this.radio2PhaseYes.TabStop = true;
            this.radio2PhaseYes.UseVisualStyleBackColor = true;
            // 
            // labelCan3Phase
            // 
            resources.ApplyResources(this.labelCan3Phase, "labelCan3Phase");
            this.labelCan3Phase.Name = "labelCan3Phase";
            // 
            // tableLayout3Phase
            // 
            resources.ApplyResources(this.tableLayout3Phase, "tableLayout3Phase");
            this.tableLayoutPhases.SetColumnSpan(this.tableLayout3Phase, 2);
            this.tableLayout3Phase.Controls.Add(this.radio3PhaseNo, 0, 0);
            this.tableLayout3Phase.Controls.Add(this.radio3PhaseYes, 0, 0);
            this.tableLayout3Phase.Name = "tableLayout3Phase";
            // 
            // radio3PhaseNo
            // 
            resources.ApplyResources(this.radio3PhaseNo, "radio3PhaseNo");
            this.radio3PhaseNo.Name = "radio3PhaseNo";
            this.radio3PhaseNo.TabStop = true;
            this.radio3PhaseNo.UseVisualStyleBackColor = true;
            // 
            // radio3PhaseYes
            // 
            resources.ApplyResources(this.radio3PhaseYes, "radio3PhaseYes");
            this.radio3PhaseYes.Name = "radio3PhaseYes";
            this.radio3PhaseYes.TabStop = true;
            this.radio3PhaseYes.UseVisualStyleBackColor = true;
            // 
            // editMaxParallel2Phase
            // 
            resources.ApplyResources(this.editMaxParallel2Phase, "editMaxParallel2Phase");
            this.editMaxParallel2Phase.Name = "editMaxParallel2Phase";
            // 
            // editMaxParallel1Phase
            // 
            resources.ApplyResources(this.editMaxParallel1Phase, "editMaxParallel1Phase");
            this.editMaxParallel1Phase.Name = "editMaxParallel1Phase";
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabSharedControlsPage);
            this.tabControl.Controls.Add(this.tabPageGeneral);
            this.tabControl.Controls.Add(this.tabPageAc);
            this.tabControl.Controls.Add(this.tabPageGenerator);
            this.tabControl.Controls.Add(this.tabPageBattery);
            this.tabControl.Controls.Add(this.tabPageEfficiency);
            this.tabControl.Controls.Add(this.tabPagePhases);
            resources.ApplyResources(this.tabControl, "tabControl");
            this.tabControl.Name = "tabControl";
            this.tabControl.SharedControlsPage = this.tabSharedControlsPage;
            this.tabControl.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Wizard;
            ultraTab1.TabPage = this.tabPageGeneral;
            ultraTab2.TabPage = this.tabPageAc;
            resources.ApplyResources(ultraTab2, "ultraTab2");
            ultraTab2.ForceApplyResources = "";
            ultraTab3.TabPage = this.tabPageGenerator;
            resources.ApplyResources(ultraTab3, "ultraTab3");
            ultraTab3.ForceApplyResources = "";
            ultraTab4.TabPage = this.tabPageBattery;
            resources.ApplyResources(ultraTab4, "ultraTab4");
            ultraTab4.ForceApplyResources = "";
            ultraTab5.TabPage = this.tabPageEfficiency;
            resources.ApplyResources(ultraTab5, "ultraTab5");
            ultraTab5.ForceApplyResources = "";
            ultraTab6.TabPage = this.tabPagePhases;
            resources.ApplyResources(ultraTab6, "ultraTab6");
            ultraTab6.ForceApplyResources = "";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4,
            ultraTab5,
            ultraTab6});
            // 
            // tabSharedControlsPage
            // 
            resources.ApplyResources(this.tabSharedControlsPage, "tabSharedControlsPage");
            this.tabSharedControlsPage.Name = "tabSharedControlsPage";
            // 
            // UserControlBatterieInv
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl);
            this.Name = "UserControlBatterieInv";
            this.tabPageAc.ResumeLayout(false);
            this.tableLayoutAc.ResumeLayout(false);
            this.tableLayoutAc.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editAcRatedVoltage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAcRatedPower)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAc30MinPower)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editAc60MinPower)).EndInit();
            this.tabPageGenerator.ResumeLayout(false);
            this.tableLayoutGenerator.ResumeLayout(false);
            this.tableLayoutGenerator.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editAcMaxGenCurrent)).EndInit();
            this.tabPageBattery.ResumeLayout(false);
            this.tableLayoutBattery.ResumeLayout(false);
            this.tableLayoutBattery.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editBattMaxInputVoltage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editBattMinInputVoltage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editBattRatedInputVoltage)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editBattMaxCurrent)).EndInit();
            this.tabPageEfficiency.ResumeLayout(false);
            this.tableLayoutEfficiency.ResumeLayout(false);
            this.tableLayoutEfficiency.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridEfficiency)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.chartEfficiency)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editConsumptionWithoutLoad)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editConsumptionStandby)).EndInit();
            this.tabPagePhases.ResumeLayout(false);
            this.tableLayoutPhases.ResumeLayout(false);
            this.tableLayoutPhases.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editMaxParallel3Phase)).EndInit();
            this.tableLayout1Phase.ResumeLayout(false);
            this.tableLayout1Phase.PerformLayout();
            this.tableLayout2Phase.ResumeLayout(false);
            this.tableLayout2Phase.PerformLayout();
            this.tableLayout3Phase.ResumeLayout(false);
            this.tableLayout3Phase.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.editMaxParallel2Phase)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.editMaxParallel1Phase)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// The wizard-style tab host; its Tabs order defines the indices used by ActivePage.
        /// </summary>
        private UltraTabControl tabControl;
        private UltraTabSharedControlsPage tabSharedControlsPage;
        /// <summary>
        /// The first tab; it holds only what AddAllgemeineDatenUC adds at run time.
        /// </summary>
        private UltraTabPageControl tabPageGeneral;
        private UltraTabPageControl tabPageAc;
        private TableLayoutPanel tableLayoutAc;
        private Label labelAcRatedVoltage;
        private Label labelAcRatedPower;
        private Label labelAc30MinPower;
        private Label labelAc60MinPower;
        private UltraNumericEditor editAcRatedVoltage;
        private UltraNumericEditor editAcRatedPower;
        private UltraNumericEditor editAc30MinPower;
        private UltraNumericEditor editAc60MinPower;
        private UltraTabPageControl tabPageGenerator;
        private TableLayoutPanel tableLayoutGenerator;
        private Label labelAcMaxGenCurrent;
        private UltraNumericEditor editAcMaxGenCurrent;
        private UltraTabPageControl tabPageBattery;
        private TableLayoutPanel tableLayoutBattery;
        private Label labelBattMaxInputVoltage;
        private Label labelBattMinInputVoltage;
        private Label labelBattRatedInputVoltage;
        private Label labelBattMaxCurrent;
        private UltraNumericEditor editBattMaxInputVoltage;
        private UltraNumericEditor editBattMinInputVoltage;
        private UltraNumericEditor editBattRatedInputVoltage;
        private UltraNumericEditor editBattMaxCurrent;
        private UltraTabPageControl tabPageEfficiency;
        private TableLayoutPanel tableLayoutEfficiency;
        private Label labelConsumptionWithoutLoad;
        private Label labelConsumptionStandby;
        private UltraNumericEditor editConsumptionWithoutLoad;
        private UltraNumericEditor editConsumptionStandby;
        /// <summary>
        /// Its type switches to ScatterLineChart in FillChartData, and its axis ranges are set at
        /// the end of Initialize.
        /// </summary>
        private UltraChart chartEfficiency;
        /// <summary>
        /// Shows ViewModel.EfficiencyPoints, while the chart plots the separate
        /// EfficiencyPointsSpline list.
        /// </summary>
        private UltraGrid gridEfficiency;
        private UltraTabPageControl tabPagePhases;
        private TableLayoutPanel tableLayoutPhases;
        private Label labelCan3Phase;
        private Label labelCan1Phase;
        private Label labelMaxParallel1Phase;
        private Label labelCan2Phase;
        private Label labelMaxParallel2Phase;
        private Label labelMaxParallel3Phase;
        private UltraNumericEditor editMaxParallel1Phase;
        private UltraNumericEditor editMaxParallel2Phase;
        private UltraNumericEditor editMaxParallel3Phase;
        /// <summary>
        /// Each of these panels holds one Yes/No radio pair, placed in the value column of
        /// tableLayoutPhases and spanning two columns.
        /// </summary>
        private TableLayoutPanel tableLayout1Phase;
        private RadioButton radio1PhaseNo;
        private RadioButton radio1PhaseYes;
        private TableLayoutPanel tableLayout2Phase;
        private RadioButton radio2PhaseNo;
        private RadioButton radio2PhaseYes;
        private TableLayoutPanel tableLayout3Phase;
        private RadioButton radio3PhaseNo;
        private RadioButton radio3PhaseYes;
    }
}
