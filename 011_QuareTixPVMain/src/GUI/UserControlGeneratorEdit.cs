/*
 * Shows a generator record from a DBGeneratorViewModel on four tabs: General, Electrical, Fuel and
 * Additional. A caller creates the control, sets ViewModel and then calls Initialize, because the
 * constructor only builds the controls and no binding can exist before a view model is present.
 * Initialize links the electrical editors and combo boxes to view model properties by name and
 * fills the fuel grid. It also draws the consumption chart from the spline points. After each grid
 * edit, the new value is checked and then the view model's spline recalculation command runs,
 * after which the chart is rebuilt from the new points. When the view model is read-only, the
 * input controls are disabled.
 */
namespace QuareTix.PV.Main.GUI
{
    using QuareTix.Common;
    using QuareTix.Common.Forms;
    using QuareTix.PV.Main.ProgramConfiguration;
    using QuareTix.PV.Main.Properties;
    using QuareTix.PV.ViewModels;
    using Infragistics.Win.UltraWinChart;
    using Infragistics.Win.UltraWinEditors;
    using Infragistics.Win.UltraWinGrid;
    using Infragistics.Win.UltraWinTabControl;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Data;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    /// <summary>
    /// Edit view for a generator, typed to DBGeneratorViewModel through IDbEditView; the view holds
    /// no generator data of its own and reads and writes everything through ViewModel.
    /// </summary>
    public class UserControlGeneratorEdit : UserControl, QuareTix.PV.Contracts.IDbEditView<DBGeneratorViewModel>
    {
        #region Private Fields (22) 

        /// <summary>
        /// Only ever assigned null here, so Dispose skips it.
        /// </summary>
        private IContainer components;
        private UltraTabControl tabControl;
        private UltraTabSharedControlsPage tabSharedControlsPage;

        private UltraTabPageControl tabPageGeneral;
        private UltraTabPageControl tabPageElectrical;
        private UltraTabPageControl tabPageFuel;
        private TableLayoutPanel tableLayoutPanelFuel;
        private UltraChart chartFuelConsumption;
        private UltraTabPageControl tabPageAdditional;

        private TableLayoutPanel tableLayoutPanelAdditional;
        private TableLayoutPanel tableLayoutPanelElectrical;
        private Label labelRatedVoltage;
        private Label labelRatedPower;
        private Label labelNumberOfPhases;
        private UltraNumericEditor numericEditorRatedPower;
        private UltraNumericEditor numericEditorRatedVoltage;
        private Label labelFuel;
        private ComboBox comboBoxFuel;

        private UltraGrid gridFuelConsumption;
        private ComboBox comboBoxNumberOfPhases;

        private Label labelHint;

        /// <summary>
        /// Holds the bound view model; it has no null check, so ViewModel must be set before
        /// Initialize or the read-only getter is used.
        /// </summary>
        private DBGeneratorViewModel viewModel;

        #endregion Private Fields 

        #region Public Constructors (1) 

        /// <summary>
        /// Builds and configures the controls but binds nothing; data binding waits for Initialize
        /// because the view model is not yet known.
        /// </summary>
        public UserControlGeneratorEdit()
        {
            this.components = null;

            this.InitializeComponent();

            // Runs after InitializeComponent so that GuiConfig finds the fully built control tree.
            GuiConfig.Instance.ConfigureControls(this);
        }

        #endregion Public Constructors 

        #region Public Properties (2) 

        public DBGeneratorViewModel ViewModel
        {
            get { return this.viewModel; }
            set { this.viewModel = value; }
        }

        /// <summary>
        /// Index of the selected tab, 0 to 3 in the order General, Electrical, Fuel, Additional;
        /// setting a value outside that range throws from the Tabs indexer.
        /// </summary>
        public int ActivePage
        {
            get { return this.tabControl.Tabs.IndexOf(this.tabControl.SelectedTab); }
            set { this.tabControl.SelectedTab = this.tabControl.Tabs[value]; }
        }

        #endregion Public Properties 

        #region Private Properties (1) 

        /// <summary>
        /// The getter reports the view model's flag, but the setter only changes the controls and
        /// never writes back, so the two can differ if the setter is given another value.
        /// </summary>
        private bool ReadOnly
        {
            get { return this.ViewModel.ReadOnly; }
            set
            {
                var controls = GuiConfig.GetAllControls(this);

                // Labels stay enabled so their text keeps its normal colour; every other control
                // returned by GuiConfig.GetAllControls is set to the opposite of value.
                foreach (var c in controls)
                {
                    if (c is Label)
                        continue;

                    c.Enabled = !value;
                }
            }
        }

        #endregion Private Properties 

        #region Public Methods (2) 

        /// <summary>
        /// Tabs[0] is the General page, since ultraTab1 is added first in InitializeComponent; the
        /// host places its own general-data control there.
        /// </summary>
        public void AddAllgemeineDatenUC(UserControl uc)
        {
            this.tabControl.Tabs[0].TabPage.Controls.Add(uc);
        }

        /// <summary>
        /// Must be called once, after ViewModel is assigned; calling it again would add a second
        /// ActivePage binding and a second Value binding on each editor, and the Binding
        /// collections reject that.
        /// </summary>
        public void Initialize()
        {
            this.InitializeElementBindings();
        }

        #endregion Public Methods 

        #region Private Methods (9) 

        /// <summary>
        /// Sets axis titles with units for the chart. The bottom title is the RS_Auslastung text
        /// plus " [%]", and the left title is RS_Brennstoffverbrauch plus the fuel flow unit from
        /// BaseViewModel, the same captions the grid gets.
        /// </summary>
        private void InitializeChartPVModules()
        {
            this.chartFuelConsumption.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartFuelConsumption.Axis.Y.NumericAxisType = Infragistics.UltraChart.Shared.Styles.NumericAxisType.Linear;
            this.chartFuelConsumption.Axis.X.Visible = true;
            this.chartFuelConsumption.TitleLeft.Visible = true;
            this.chartFuelConsumption.TitleBottom.Visible = true;
            this.chartFuelConsumption.TitleLeft.HorizontalAlign = StringAlignment.Center;
            this.chartFuelConsumption.TitleBottom.HorizontalAlign = StringAlignment.Center;
            this.chartFuelConsumption.TitleBottom.Text = Resources.RS_Auslastung + " [%]";
            this.chartFuelConsumption.TitleLeft.Text = Resources.RS_Brennstoffverbrauch + " [" + BaseViewModel.FuelFlowRateBase + "]";
            this.chartFuelConsumption.TitleBottom.Margins.Bottom = 2;
            this.chartFuelConsumption.TitleBottom.Margins.Top = 2;
            this.chartFuelConsumption.TitleBottom.Margins.Left = 2;
            this.chartFuelConsumption.TitleBottom.Margins.Right = 2;
        }

        /// <summary>
        /// Rebuilds the chart from GeneratorFuelConsumptionsSpline: each point becomes one row
        /// (load, consumption rounded to two places) in a two-column table used as scatter data. It
        /// is called on first setup and again after every grid edit, so it recreates its tables
        /// each time instead of appending to them.
        /// </summary>
        private void InitializeChartValues()
        {
            this.chartFuelConsumption.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ScatterLineChart;
            DataTable dataTable2 = new DataTable();
            DataTable dataTable1 = new DataTable();

            dataTable1.Columns.Add("NodeX", typeof(double));
            dataTable1.Columns.Add("NodeY", typeof(double));

            foreach (QuareTix.PV.ViewModels.TupelViewModel<double, double> fvm in this.ViewModel.GeneratorFuelConsumptionsSpline)
            {
                dataTable1.Rows.Add(
                    this.ViewModel.GeneratorFuelConsumptionsSpline.FirstOrDefault(ep =>ep.Value1.Equals(fvm.Value1))==null
                        ?new object[2]  { 0, fvm.Value2.Round(2) }
                        :new object[2] { fvm.Value1, fvm.Value2.Round(2) });
            }

            // An empty table goes in as line data, so only the scatter points from dataTable1 are
            // drawn.
            this.chartFuelConsumption.ScatterLineChart.LineData.DataSource = dataTable2;
            this.chartFuelConsumption.ScatterLineChart.LineData.SwapRowsAndColumns = true;
            this.chartFuelConsumption.ScatterLineChart.LineData.DataBind();
            this.chartFuelConsumption.ScatterLineChart.ScatterData.DataSource = dataTable1;
            this.chartFuelConsumption.ScatterLineChart.ScatterData.DataBind();
            // Column 0 (NodeX) supplies the X value and column 1 (NodeY) the Y value of each
            // point.
            this.chartFuelConsumption.ScatterLineChart.Scatter.ColumnX = 0; //für Streupunkte
            this.chartFuelConsumption.ScatterLineChart.Scatter.ColumnY = 1; //für Streupunkte
            this.chartFuelConsumption.Data.DataBind();
            this.chartFuelConsumption.Axis.Y2.Visible = false;
            this.chartFuelConsumption.Axis.X2.Extent = 0;
            this.chartFuelConsumption.Tooltips.Format = Infragistics.UltraChart.Shared.Styles.TooltipStyle.XandY;
            this.chartFuelConsumption.Tooltips.FormatString = "X: <ITEM_LABEL> Y: <DATA_VALUE> ";
            this.chartFuelConsumption.ScatterLineChart.Scatter.Icon = Infragistics.UltraChart.Shared.Styles.SymbolIcon.Circle;
            this.chartFuelConsumption.ScatterLineChart.Scatter.IconSize = Infragistics.UltraChart.Shared.Styles.SymbolIconSize.Size1;

            // The custom range replaces the designer's fixed 0 to 100 X range with one that ends
            // at the largest load in the spline.
            this.chartFuelConsumption.Axis.X.RangeMin = 0;
            this.chartFuelConsumption.Axis.X.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;

            // Sorting by Value1 and taking Last gives the point with the greatest load; Last
            // throws on an empty sequence, so the spline must hold at least one point.
            QuareTix.PV.ViewModels.TupelViewModel<double, double> lastPointX = this.ViewModel.GeneratorFuelConsumptionsSpline.Select(o => o).OrderBy(f => f.Value1).Last();
            this.chartFuelConsumption.Axis.X.RangeMax = lastPointX.Value1;
            this.chartFuelConsumption.Axis.Y.RangeMin = 0;

            QuareTix.PV.ViewModels.TupelViewModel<double, double> lastPointY = this.ViewModel.GeneratorFuelConsumptionsSpline.Select(o => o).OrderBy(f => f.Value2).Last();
            // Ten percent headroom over the highest consumption: a top value of 40 gives a Y range
            // of 0 to 44.
            this.chartFuelConsumption.Axis.Y.RangeMax = lastPointY.Value2 * 1.1;

            this.chartFuelConsumption.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
        }

        /// <summary>
        /// Wires every control to the view model in a fixed order: tab index, fuel list, electrical
        /// fields, phase list, chart and grid, with the read-only state applied last among the
        /// controls before the grid is filled.
        /// </summary>
        private void InitializeElementBindings()
        {
            var propertyName = this.ViewModel.FieldName(x => x.ActivePage);
            // Binds the selected tab to the view model, so the view model's value decides which
            // page opens first.
            this.DataBindings.Add(new Binding("ActivePage", this.ViewModel, propertyName));

            // The BindingSource lists the fuel items, which must expose Key and Value members to
            // match DisplayMember and ValueMember.
            this.comboBoxFuel.DataSource = new BindingSource(this.ViewModel.AvailableFuels, null);
            this.comboBoxFuel.DisplayMember = "Value";
            this.comboBoxFuel.ValueMember = "Key";
            // SelectedValue is set after DataSource, DisplayMember and ValueMember, so the match
            // is made against the Key member of the fuel items.
            this.comboBoxFuel.SelectedValue = this.ViewModel.SelectedFuelID;

            // For each numeric field, the same property name goes into the Tag of both the label
            // and the editor. The name also selects the entry in NumericEditViewModels that
            // supplies the label text, range and mask.
            propertyName = this.ViewModel.FieldName(x => x.AC_RatedVoltage);
            this.labelRatedVoltage.Tag = propertyName;
            this.ApplyLabelFormattings(this.labelRatedVoltage, propertyName);
            this.numericEditorRatedVoltage.Tag = propertyName;
            this.ApplyNumericEditFormattings(this.numericEditorRatedVoltage, propertyName);

            propertyName = this.ViewModel.FieldName(x => x.AC_RatedPower);
            this.labelRatedPower.Tag = propertyName;
            this.ApplyLabelFormattings(this.labelRatedPower, propertyName);
            this.numericEditorRatedPower.Tag = propertyName;
            this.ApplyNumericEditFormattings(this.numericEditorRatedPower, propertyName);

            propertyName = this.ViewModel.FieldName(x => x.NumberOfPhases);
            this.labelNumberOfPhases.Tag = propertyName;
            this.ApplyLabelFormattings(this.labelNumberOfPhases, propertyName);

            // The property name lives only in the Tag here; the phase count is not data-bound and
            // reaches the view model through the SelectedValueChanged handler.
            this.comboBoxNumberOfPhases.Tag = propertyName;
            this.comboBoxNumberOfPhases.DataSource = new BindingSource(this.ViewModel.AvailablePhases, null);
            this.comboBoxNumberOfPhases.DisplayMember = "Value";
            this.comboBoxNumberOfPhases.ValueMember = "Key";
            // This assignment raises SelectedValueChanged, but the handler ignores it because the
            // combo box has no focus during setup.
            this.comboBoxNumberOfPhases.SelectedValue = this.ViewModel.NumberOfPhases;

            // The palette is set before the chart is built so the first drawing already uses it.
            this.chartFuelConsumption.ColorModel.CustomPalette = ColorsPV.Instance.CustomChartPalette;

            this.InitializeChartPVModules();
            this.InitializeChartValues();

            this.ReadOnly = this.ViewModel.ReadOnly;
            // Column 0 holds the load percentages and is locked against editing; only column 1,
            // the consumption, can be edited.
            this.gridFuelConsumption.DataSource = this.ViewModel.GeneratorFuelConsumptionValues;
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.NoEdit;
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[0].Header.Caption = Resources.RS_Auslastung + " [%]";
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[1].Header.Caption = Resources.RS_Brennstoffverbrauch + " [" + BaseViewModel.FuelFlowRateBase + "]";
        }

        /// <summary>
        /// Applies the label formattings.
        /// </summary>
        /// <param name="label">The label.</param>
        /// <param name="propertyName">Name of the property.</param>
        private void ApplyLabelFormattings(Label label, string propertyName)
        {
            string description = "xxxDefaultxxx";
            try
            {
                // Throws if NumericEditViewModels has no entry for propertyName, in which case a
                // message is shown and the label keeps the placeholder text.
                description = this.ViewModel.NumericEditViewModels[propertyName].FieldDescriptionWithUnit;
            }
            catch (Exception)
            {
                MessageBox.Show("Error, No Property Description found for:" + propertyName);
            }

            label.Text = description;
        }

        /// <summary>
        /// Applies the UltraNumericEditor Formattings
        /// </summary>
        /// <param name="uneElement"></param>
        /// <param name="propertyName"></param>
        private void ApplyNumericEditFormattings(UltraNumericEditor uneElement, string propertyName)
        {
            // Any failure inside shows a message and leaves the editor partly set up; a failure
            // before the final step also means the Value binding is never added.
            try
            {
                uneElement.PromptChar = ' ';
                uneElement.Nullable = true;
                // Only System.Double fields get a double editor; every other field type falls back
                // to an integer editor.
                if (this.ViewModel.NumericEditViewModels[propertyName].FieldType.Equals(typeof(System.Double)))
                {
                    uneElement.NumericType = NumericType.Double;
                }
                else
                {
                    uneElement.NumericType = NumericType.Integer;
                }

                uneElement.MinValue = this.ViewModel.NumericEditViewModels[propertyName].Min;
                uneElement.MaxValue = this.ViewModel.NumericEditViewModels[propertyName].Max;
                uneElement.MaskInput = this.ViewModel.NumericEditViewModels[propertyName].FieldMask;

                // Two-way binding of the editor's Value to the view model property with the same
                // name.
                uneElement.DataBindings.Add(new Binding("Value", this.ViewModel, propertyName));
            }
            catch (Exception e)
            {
                MessageBox.Show("Error, Labelling and NumericEditFormatting for: " + uneElement.Name + " in Property: " + propertyName + e.Message);
            }
        }

        private void ComboBoxNumberOfPhasesSelectedValueChanged(object sender, EventArgs e)
        {
            // The Focused check lets through only changes the user makes, not those from setting
            // DataSource or SelectedValue in code. The cast needs the Key of AvailablePhases to be
            // an int.
            if (this.comboBoxNumberOfPhases.Focused)
            {
                this.ViewModel.NumberOfPhases = (int)this.comboBoxNumberOfPhases.SelectedValue;
            }
        }

        /// <summary>
        /// This runs after every grid cell edit. The spline recalculation command runs, and then
        /// the chart is rebuilt.
        /// </summary>
        private void GenerationParametersEditorView_AfterExitEditMode(object sender, EventArgs e)
        {
            this.ViewModel.RecalculateGeneratorFuelConsumptionsSpline.Execute(null);
            this.InitializeChartValues();
        }

        /// <summary>
        /// Validiert DB Eingabe, es werden nur doubles >= 0 akzeptiert.
        /// </summary>
        /// <param name="sender">Objekt</param>
        /// <param name="e">Args</param>
        private void ultraGrid1_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            // The current cell's text is checked before the edit is committed. Text that fails to
            // parse, such as "abc", leaves val at 0 and restores OriginalValue. A negative number
            // such as "-5" parses and is also reset by the second check. The edit is not
            // cancelled; only the cell value is replaced.
            UltraGrid ug = sender as UltraGrid;

            // Redrawing is suspended while the cell value may be swapped back.
            ug.BeginUpdate();

            UltraGridCell ugc = ug.ActiveCell;
            double val = 0;
            if (!double.TryParse(ugc.Text, out val))
            {
                ugc.Value = ugc.OriginalValue;
            }

            if (val < 0)
            {
                ugc.Value = ugc.OriginalValue;
            }

            ug.EndUpdate();
        }

        /// <summary>
        /// Changes part of the designer layout: header clicks select instead of sort, column
        /// selection is turned off, and highlight colours become transparent except for column 0,
        /// which uses the ColorsPV selection colour.
        /// </summary>
        private void UltraGrid1_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            this.gridFuelConsumption.DisplayLayout.Override.HeaderClickAction = HeaderClickAction.Select;
            this.gridFuelConsumption.DisplayLayout.Override.SelectTypeCol = SelectType.None;
            this.gridFuelConsumption.DisplayLayout.Override.ActiveRowAppearance.BackColor = Color.Transparent;
            this.gridFuelConsumption.DisplayLayout.Override.SelectedCellAppearance.BackColor = Color.Transparent;
            this.gridFuelConsumption.DisplayLayout.Override.SelectedRowAppearance.BackColor = Color.Transparent;
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[0].Layout.Override.RowSelectorAppearance.BackColor = ColorsPV.Instance.Selection;
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[0].Layout.Override.SelectedCellAppearance.BackColor = ColorsPV.Instance.Selection;
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[0].Layout.Override.SelectedRowAppearance.BackColor = ColorsPV.Instance.Selection;
            this.gridFuelConsumption.DisplayLayout.Bands[0].Columns[0].Layout.Override.RowEditTemplateUIType = RowEditTemplateUIType.None;

            this.gridFuelConsumption.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gridFuelConsumption.DisplayLayout.Override.AllowAddNew = AllowAddNew.Yes;
            this.gridFuelConsumption.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gridFuelConsumption.DisplayLayout.Override.AllowUpdate = Infragistics.Win.DefaultableBoolean.True;
            this.gridFuelConsumption.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.None;
            this.gridFuelConsumption.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gridFuelConsumption.DisplayLayout.Override.BorderStyleTemplateAddRow = Infragistics.Win.UIElementBorderStyle.None;
            this.gridFuelConsumption.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsVista;
        }

        #endregion Private Methods 

        #region Protected Methods (1) 

        /// <summary>
        /// Disposes the component container when it exists, then lets the base class dispose the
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

        #endregion Protected Methods 

        #region Private Methods (1) 

        /// <summary>
        /// Builds the controls from the resource file. The tab order here fixes the indexes that
        /// ActivePage and AddAllgemeineDatenUC rely on. This method also attaches the grid's
        /// BeforeExitEditMode and AfterExitEditMode handlers and the phase combo box handler. The
        /// chart starts as a line chart with fixed 0 to 100 axes until InitializeChartValues
        /// replaces it.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UserControlGeneratorEdit));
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
            UltraTab ultraTab1 = new UltraTab();
            UltraTab ultraTab2 = new UltraTab();
            UltraTab ultraTab3 = new UltraTab();
            UltraTab ultraTab4 = new UltraTab();
            this.tabPageGeneral = new UltraTabPageControl();
            this.tabPageElectrical = new UltraTabPageControl();
            this.tableLayoutPanelElectrical = new TableLayoutPanel();
            this.numericEditorRatedPower = new UltraNumericEditor();
            this.numericEditorRatedVoltage = new UltraNumericEditor();
            this.labelRatedVoltage = new Label();
            this.labelRatedPower = new Label();
            this.labelNumberOfPhases = new Label();
            this.comboBoxNumberOfPhases = new ComboBox();
            this.labelHint = new Label();
            this.tabPageFuel = new UltraTabPageControl();
            this.tableLayoutPanelFuel = new TableLayoutPanel();
            this.gridFuelConsumption = new UltraGrid();
            this.labelFuel = new Label();
            this.comboBoxFuel = new ComboBox();
            this.chartFuelConsumption = new UltraChart();
            this.tabPageAdditional = new UltraTabPageControl();
            this.tableLayoutPanelAdditional = new TableLayoutPanel();
            this.tabControl = new UltraTabControl();
            this.tabSharedControlsPage = new UltraTabSharedControlsPage();
            this.tabPageElectrical.SuspendLayout();
            this.tableLayoutPanelElectrical.SuspendLayout();
            ((ISupportInitialize)(this.numericEditorRatedPower)).BeginInit();
            ((ISupportInitialize)(this.numericEditorRatedVoltage)).BeginInit();
            this.tabPageFuel.SuspendLayout();
            this.tableLayoutPanelFuel.SuspendLayout();
            ((ISupportInitialize)(this.gridFuelConsumption)).BeginInit();
            ((ISupportInitialize)(this.chartFuelConsumption)).BeginInit();
            this.tabPageAdditional.SuspendLayout();
            ((ISupportInitialize)(this.tabControl)).BeginInit();
            this.tabControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabPageGeneral
            // 
            resources.ApplyResources(this.tabPageGeneral, "tabPageGeneral");
            this.tabPageGeneral.Name = "tabPageGeneral";
            // 
            // tabPageElectrical
            // 
            this.tabPageElectrical.Controls.Add(this.tableLayoutPanelElectrical);
            resources.ApplyResources(this.tabPageElectrical, "tabPageElectrical");
            this.tabPageElectrical.Name = "tabPageElectrical";
            // 
            // tableLayoutPanelElectrical
            // 
            resources.ApplyResources(this.tableLayoutPanelElectrical, "tableLayoutPanelElectrical");
            this.tableLayoutPanelElectrical.Controls.Add(this.numericEditorRatedPower, 2, 2);
            this.tableLayoutPanelElectrical.Controls.Add(this.numericEditorRatedVoltage, 2, 1);
            this.tableLayoutPanelElectrical.Controls.Add(this.labelRatedVoltage, 1, 1);
            this.tableLayoutPanelElectrical.Controls.Add(this.labelRatedPower, 1, 2);
            this.tableLayoutPanelElectrical.Controls.Add(this.labelNumberOfPhases, 1, 3);
            this.tableLayoutPanelElectrical.Controls.Add(this.comboBoxNumberOfPhases, 2, 3);
            this.tableLayoutPanelElectrical.Controls.Add(this.labelHint, 3, 1);
            this.tableLayoutPanelElectrical.Name = "tableLayoutPanelElectrical";
            // 
            // numericEditorRatedPower
            // 
            resources.ApplyResources(this.numericEditorRatedPower, "numericEditorRatedPower");
            this.numericEditorRatedPower.Name = "numericEditorRatedPower";
            // 
            // numericEditorRatedVoltage
            // 
            resources.ApplyResources(this.numericEditorRatedVoltage, "numericEditorRatedVoltage");
            this.numericEditorRatedVoltage.Name = "numericEditorRatedVoltage";
            // 
            // labelRatedVoltage
            // 
            resources.ApplyResources(this.labelRatedVoltage, "labelRatedVoltage");
            this.labelRatedVoltage.Name = "labelRatedVoltage";
            // 
            // labelRatedPower
            // 
            resources.ApplyResources(this.labelRatedPower, "labelRatedPower");
            this.labelRatedPower.Name = "labelRatedPower";
            // 
            // labelNumberOfPhases
            // 
            resources.ApplyResources(this.labelNumberOfPhases, "labelNumberOfPhases");
            this.labelNumberOfPhases.Name = "labelNumberOfPhases";
            // 
            // comboBoxNumberOfPhases
            // 
            resources.ApplyResources(this.comboBoxNumberOfPhases, "comboBoxNumberOfPhases");
            this.comboBoxNumberOfPhases.FormattingEnabled = true;
            this.comboBoxNumberOfPhases.Name = "comboBoxNumberOfPhases";
            this.comboBoxNumberOfPhases.SelectedValueChanged += new System.EventHandler(this.ComboBoxNumberOfPhasesSelectedValueChanged);
            // 
            // labelHint
            // 
            resources.ApplyResources(this.labelHint, "labelHint");
            this.labelHint.Name = "labelHint";
            // 
            // tabPageFuel
            // 
            this.tabPageFuel.Controls.Add(this.tableLayoutPanelFuel);
            resources.ApplyResources(this.tabPageFuel, "tabPageFuel");
            this.tabPageFuel.Name = "tabPageFuel";
            // 
            // tableLayoutPanelFuel
            // 
            resources.ApplyResources(this.tableLayoutPanelFuel, "tableLayoutPanelFuel");
            this.tableLayoutPanelFuel.Controls.Add(this.gridFuelConsumption, 3, 3);
            this.tableLayoutPanelFuel.Controls.Add(this.labelFuel, 1, 1);
            this.tableLayoutPanelFuel.Controls.Add(this.comboBoxFuel, 2, 1);
            this.tableLayoutPanelFuel.Controls.Add(this.chartFuelConsumption, 1, 3);
            this.tableLayoutPanelFuel.Name = "tableLayoutPanelFuel";
            // 
            // gridFuelConsumption
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Appearance = appearance1;
            this.gridFuelConsumption.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.gridFuelConsumption.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gridFuelConsumption.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gridFuelConsumption.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.HideRowSelector;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.gridFuelConsumption.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.gridFuelConsumption.DisplayLayout.MaxColScrollRegions = 1;
            this.gridFuelConsumption.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.gridFuelConsumption.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.Yes;
            this.gridFuelConsumption.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.gridFuelConsumption.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.gridFuelConsumption.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.gridFuelConsumption.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gridFuelConsumption.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.gridFuelConsumption.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gridFuelConsumption.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.CellAppearance = appearance8;
            this.gridFuelConsumption.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect;
            this.gridFuelConsumption.DisplayLayout.Override.CellPadding = 0;
            this.gridFuelConsumption.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.gridFuelConsumption.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.gridFuelConsumption.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            this.gridFuelConsumption.DisplayLayout.Override.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.OnlyWhenSorted;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            resources.ApplyResources(appearance11, "appearance11");
            appearance11.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.RowAppearance = appearance11;
            this.gridFuelConsumption.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.DisableFilteredOutRows;
            this.gridFuelConsumption.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.gridFuelConsumption.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.gridFuelConsumption.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.gridFuelConsumption.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            resources.ApplyResources(appearance12, "appearance12");
            appearance12.ForceApplyResources = "";
            this.gridFuelConsumption.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.gridFuelConsumption.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gridFuelConsumption.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.gridFuelConsumption, "gridFuelConsumption");
            this.gridFuelConsumption.Name = "gridFuelConsumption";
            this.tableLayoutPanelFuel.SetRowSpan(this.gridFuelConsumption, 5);
            this.gridFuelConsumption.AfterExitEditMode += new System.EventHandler(this.GenerationParametersEditorView_AfterExitEditMode);
            this.gridFuelConsumption.BeforeExitEditMode += new Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventHandler(this.ultraGrid1_BeforeExitEditMode);
            // 
            // labelFuel
            // 
            resources.ApplyResources(this.labelFuel, "labelFuel");
            this.labelFuel.Name = "labelFuel";
            // 
            // comboBoxFuel
            // 
            resources.ApplyResources(this.comboBoxFuel, "comboBoxFuel");
            this.comboBoxFuel.FormattingEnabled = true;
            this.comboBoxFuel.Name = "comboBoxFuel";
            // 
            // chartFuelConsumption
            // 
            this.chartFuelConsumption.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart;
            this.chartFuelConsumption.Axis.BackColor = System.Drawing.Color.FromArgb(255, 248, 220);
            paintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement1.Fill = System.Drawing.Color.FromArgb(255, 248, 220);
            this.chartFuelConsumption.Axis.PE = paintElement1;
            this.chartFuelConsumption.Axis.X.Extent = 25;
            this.chartFuelConsumption.Axis.X.Labels.Flip = true;
            this.chartFuelConsumption.Axis.X.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.X.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
            this.chartFuelConsumption.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartFuelConsumption.Axis.X.Labels.OrientationAngle = 180;
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.FormatString = "";
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartFuelConsumption.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.X.LineThickness = 1;
            this.chartFuelConsumption.Axis.X.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartFuelConsumption.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.X.MajorGridLines.Visible = true;
            this.chartFuelConsumption.Axis.X.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartFuelConsumption.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.X.MinorGridLines.Visible = false;
            this.chartFuelConsumption.Axis.X.RangeMax = 100D;
            this.chartFuelConsumption.Axis.X.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.chartFuelConsumption.Axis.X.Visible = true;
            this.chartFuelConsumption.Axis.X2.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray;
            this.chartFuelConsumption.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartFuelConsumption.Axis.X2.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
            this.chartFuelConsumption.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.FormatString = "";
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.chartFuelConsumption.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.X2.Labels.Visible = false;
            this.chartFuelConsumption.Axis.X2.LineThickness = 1;
            this.chartFuelConsumption.Axis.X2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartFuelConsumption.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.X2.MajorGridLines.Visible = true;
            this.chartFuelConsumption.Axis.X2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartFuelConsumption.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.X2.MinorGridLines.Visible = false;
            this.chartFuelConsumption.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartFuelConsumption.Axis.X2.Visible = false;
            this.chartFuelConsumption.Axis.Y.Extent = 23;
            this.chartFuelConsumption.Axis.Y.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartFuelConsumption.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
            this.chartFuelConsumption.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.FormatString = "";
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Y.LineThickness = 1;
            this.chartFuelConsumption.Axis.Y.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartFuelConsumption.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Y.MajorGridLines.Visible = true;
            this.chartFuelConsumption.Axis.Y.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartFuelConsumption.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Y.MinorGridLines.Visible = false;
            this.chartFuelConsumption.Axis.Y.RangeMax = 100D;
            this.chartFuelConsumption.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.chartFuelConsumption.Axis.Y.TickmarkInterval = 10D;
            this.chartFuelConsumption.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartFuelConsumption.Axis.Y.Visible = true;
            this.chartFuelConsumption.Axis.Y2.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray;
            this.chartFuelConsumption.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
            this.chartFuelConsumption.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.FormatString = "";
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Y2.Labels.Visible = false;
            this.chartFuelConsumption.Axis.Y2.LineThickness = 1;
            this.chartFuelConsumption.Axis.Y2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartFuelConsumption.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Y2.MajorGridLines.Visible = true;
            this.chartFuelConsumption.Axis.Y2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartFuelConsumption.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Y2.MinorGridLines.Visible = false;
            this.chartFuelConsumption.Axis.Y2.TickmarkInterval = 50D;
            this.chartFuelConsumption.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartFuelConsumption.Axis.Y2.Visible = false;
            this.chartFuelConsumption.Axis.Z.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.Z.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
            this.chartFuelConsumption.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Z.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Z.Labels.Visible = false;
            this.chartFuelConsumption.Axis.Z.LineThickness = 1;
            this.chartFuelConsumption.Axis.Z.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartFuelConsumption.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Z.MajorGridLines.Visible = true;
            this.chartFuelConsumption.Axis.Z.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartFuelConsumption.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Z.MinorGridLines.Visible = false;
            this.chartFuelConsumption.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartFuelConsumption.Axis.Z.Visible = false;
            this.chartFuelConsumption.Axis.Z2.Labels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray;
            this.chartFuelConsumption.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.Z2.Labels.ItemFormatString = "<DATA_VALUE:00.#>";
            this.chartFuelConsumption.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Z2.Labels.SeriesLabels.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F);
            this.chartFuelConsumption.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.chartFuelConsumption.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.chartFuelConsumption.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.chartFuelConsumption.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.chartFuelConsumption.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.Axis.Z2.Labels.Visible = false;
            this.chartFuelConsumption.Axis.Z2.LineThickness = 1;
            this.chartFuelConsumption.Axis.Z2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.chartFuelConsumption.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Z2.MajorGridLines.Visible = true;
            this.chartFuelConsumption.Axis.Z2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.chartFuelConsumption.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.chartFuelConsumption.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Solid;
            this.chartFuelConsumption.Axis.Z2.MinorGridLines.Visible = false;
            this.chartFuelConsumption.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.chartFuelConsumption.Axis.Z2.Visible = false;
            resources.ApplyResources(this.chartFuelConsumption, "chartFuelConsumption");
            this.chartFuelConsumption.Border.Color = System.Drawing.Color.Transparent;
            this.chartFuelConsumption.ColorModel.AlphaLevel = ((byte)(150));
            this.chartFuelConsumption.ColorModel.ColorBegin = System.Drawing.Color.Pink;
            this.chartFuelConsumption.ColorModel.ColorEnd = System.Drawing.Color.DarkRed;
            this.chartFuelConsumption.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear;
            this.tableLayoutPanelFuel.SetColumnSpan(this.chartFuelConsumption, 2);
            this.chartFuelConsumption.Effects.Effects.Add(gradientEffect1);
            this.chartFuelConsumption.Name = "chartFuelConsumption";
            this.tableLayoutPanelFuel.SetRowSpan(this.chartFuelConsumption, 5);
            this.chartFuelConsumption.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.TitleBottom.Text = resources.GetString("chartFuelConsumption.TitleBottom.Text");
            this.chartFuelConsumption.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.TitleLeft.Text = resources.GetString("chartFuelConsumption.TitleLeft.Text");
            this.chartFuelConsumption.TitleLeft.Visible = true;
            this.chartFuelConsumption.TitleTop.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.chartFuelConsumption.TitleTop.Text = resources.GetString("chartFuelConsumption.TitleTop.Text");
            this.chartFuelConsumption.TitleTop.Visible = false;
            this.chartFuelConsumption.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray;
            this.chartFuelConsumption.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray;
            // 
            // tabPageAdditional
            // 
            this.tabPageAdditional.Controls.Add(this.tableLayoutPanelAdditional);
            resources.ApplyResources(this.tabPageAdditional, "tabPageAdditional");
            this.tabPageAdditional.Name = "tabPageAdditional";
            // 
            // tableLayoutPanelAdditional
            // 
            resources.ApplyResources(this.tableLayoutPanelAdditional, "tableLayoutPanelAdditional");
            this.tableLayoutPanelAdditional.Name = "tableLayoutPanelAdditional";
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.tabSharedControlsPage);
            this.tabControl.Controls.Add(this.tabPageGeneral);
            this.tabControl.Controls.Add(this.tabPageElectrical);
            this.tabControl.Controls.Add(this.tabPageFuel);
            this.tabControl.Controls.Add(this.tabPageAdditional);
            resources.ApplyResources(this.tabControl, "tabControl");
            this.tabControl.Name = "tabControl";
            this.tabControl.SharedControlsPage = this.tabSharedControlsPage;
            this.tabControl.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.VisualStudio2005;
            ultraTab1.TabPage = this.tabPageGeneral;
            resources.ApplyResources(ultraTab1, "ultraTab1");
            ultraTab1.ForceApplyResources = "";
            ultraTab2.TabPage = this.tabPageElectrical;
            resources.ApplyResources(ultraTab2, "ultraTab2");
            ultraTab2.ForceApplyResources = "";
            ultraTab3.TabPage = this.tabPageFuel;
            resources.ApplyResources(ultraTab3, "ultraTab3");
            ultraTab3.ForceApplyResources = "";
            ultraTab4.TabPage = this.tabPageAdditional;
            resources.ApplyResources(ultraTab4, "ultraTab4");
            ultraTab4.ForceApplyResources = "";
            this.tabControl.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4});
            // 
            // tabSharedControlsPage
            // 
            resources.ApplyResources(this.tabSharedControlsPage, "tabSharedControlsPage");
            this.tabSharedControlsPage.Name = "tabSharedControlsPage";
            // 
            // UserControlGeneratorEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl);
            this.Name = "UserControlGeneratorEdit";
            this.tabPageElectrical.ResumeLayout(false);
            this.tableLayoutPanelElectrical.ResumeLayout(false);
            this.tableLayoutPanelElectrical.PerformLayout();
            ((ISupportInitialize)(this.numericEditorRatedPower)).EndInit();
            ((ISupportInitialize)(this.numericEditorRatedVoltage)).EndInit();
            this.tabPageFuel.ResumeLayout(false);
            this.tableLayoutPanelFuel.ResumeLayout(false);
            this.tableLayoutPanelFuel.PerformLayout();
            ((ISupportInitialize)(this.gridFuelConsumption)).EndInit();
            ((ISupportInitialize)(this.chartFuelConsumption)).EndInit();
            this.tabPageAdditional.ResumeLayout(false);
            ((ISupportInitialize)(this.tabControl)).EndInit();
            this.tabControl.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion Private Methods 
    }
}
