/*
 * Hosts an editor for one inverter record, held in a DbInverterGridConViewModel, spread over four
 * tabs: general data, ratings, MPP trackers and efficiency. The caller must set ViewModel and then
 * call Initialize, because every setup step and every handler reads the view model. Scalar values
 * reach the view model through data binding on numeric editors. The combo boxes and radio buttons
 * write back only while they have focus, so the values Initialize sets are not echoed back. MPP
 * tracker values are copied into a DataTable that is rebuilt after each structural change, and
 * edits are written back cell by cell. Efficiency edits trigger a spline recalculation and a chart
 * redraw.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using QuareTix.PV.ViewModels;

using Infragistics.Win.UltraWinEditors;
using Infragistics.UltraChart.Core.Primitives;
using Infragistics.UltraChart.Data;
using Infragistics.UltraChart.Shared.Events;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.UltraChart.Resources.Appearance;
using System.Xml.Linq;
using QuareTix.PV.Contracts;
using Infragistics.Win.UltraWinTabControl;
using QuareTix.Common;
using System.Windows.Forms.DataVisualization.Charting;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Implements IDbEditView so a host can supply the view model and read or set the selected tab.
    /// </summary>
    public class UserControlInverterGridConEdit : UserControl, IDbEditView<DbInverterGridConViewModel>
    {
        /// <summary>
        /// Designer container; Dispose releases it together with the components it holds.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Four tabs are added in InitializeComponent. Tab 0 receives the general-data control, and
        /// the tab index is what ActivePage reads and writes.
        /// </summary>
        private Infragistics.Win.UltraWinTabControl.UltraTabControl ultraTabControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage ultraTabSharedControlsPage1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl1;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl2;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl3;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel2;
        private Infragistics.Win.UltraWinTabControl.UltraTabPageControl ultraTabPageControl4;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel3;
        /// <summary>
        /// Bound to ViewModel.EfficiencyPoints. Its edits are limited to 0..100 and each edit
        /// redraws the chart.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridEfficiency;
        private Infragistics.Win.UltraWinChart.UltraChart ultraChartEfficiencyDiagram;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_PowerDcRating1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_PowerAcRating1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_StandByCons1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_NightCons1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MaxUdcInput1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_NomUdc1;
        /// <summary>
        /// The selected index is the phase count minus one.
        /// </summary>
        private System.Windows.Forms.ComboBox comboBox_NumberOfPhases;
        private System.Windows.Forms.RadioButton radioButton_WithoutTransformer;
        private Infragistics.Win.Misc.UltraLabel UC1_MaxDC_Power;
        private Infragistics.Win.Misc.UltraLabel UC1_MaxAC_Power;
        private Infragistics.Win.Misc.UltraLabel UC1_FeedInFrom;
        private Infragistics.Win.Misc.UltraLabel UC1_MaxInputCurrent;
        private Infragistics.Win.Misc.UltraLabel UC1_MaxInputs;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MaxDC_Power;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MaxAC_Power;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_FeedInFrom;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MaxInputCurrent;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MaxInputs;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_ChangeOfEta;
        private Infragistics.Win.Misc.UltraLabel UC1_ChangeOfEta;
        private Infragistics.Win.Misc.UltraLabel UC1_PowerDcRating;
        private Infragistics.Win.Misc.UltraLabel UC1_PowerAcRating;
        private Infragistics.Win.Misc.UltraLabel UC1_StandByCons;
        private Infragistics.Win.Misc.UltraLabel UC1_NightCons;
        private Infragistics.Win.Misc.UltraLabel UC1_MaxUdcInput;
        private Infragistics.Win.Misc.UltraLabel UC1_NomUdc;
        private Infragistics.Win.Misc.UltraLabel UC1_NumberOfPhases;
        private System.Windows.Forms.RadioButton radioButton_WithTransformer;
        /// <summary>
        /// Shows a DataTable built by GenerateMPP_Grid: one caption column plus one column per MPP
        /// tracker.
        /// </summary>
        private Infragistics.Win.UltraWinGrid.UltraGrid gridMPP;
        private System.Windows.Forms.Label label_ParallelOperation;
        private System.Windows.Forms.Label label_NumberOfMppTracker;
        /// <summary>
        /// Limited to 1..100 by InitializeComponent. User changes resize the tracker list and
        /// rebuild gridMPP.
        /// </summary>
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_NumberOfMPP_Tracker;
        private System.Windows.Forms.ComboBox comboBox_ParallelOperation;
        private System.Windows.Forms.Label label_MppInfo;
        private Infragistics.Win.Misc.UltraLabel UC1_MatchingEta20;
        private Infragistics.Win.Misc.UltraLabel UC1_MatchingEta100;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MatchingEta20_1;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor ued_MatchingEta100;

        #region Constructor
        /// <summary>
        /// InitializeComponent must run first so that GuiConfig finds the child controls. No data
        /// is bound here, because ViewModel is not set yet.
        /// </summary>
        public UserControlInverterGridConEdit()
        {
            InitializeComponent();
            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);
        }
        /// <summary>
        /// Tab 0 is filled only by this method; Initialize adds nothing to it.
        /// </summary>
        public void AddAllgemeineDatenUC(UserControlDBGrundDaten uc)
        {
            this.ultraTabControl1.Tabs[0].TabPage.Controls.Add(uc);
        }

        #endregion

        /// <summary>
        /// Must be assigned before Initialize. Every handler below reads it without a null check.
        /// </summary>
        public DbInverterGridConViewModel ViewModel { get; set; }

        /// <summary>
        /// Four tabs exist, so meaningful values are 0 to 3.
        /// </summary>
        public int ActivePage
        {
            get
            {
                return this.ultraTabControl1.Tabs.IndexOf(this.ultraTabControl1.SelectedTab);
            }
            set {
                this.ultraTabControl1.SelectedTab = this.ultraTabControl1.Tabs[value];
            }
        }

        public void Initialize()
        {
            // Binds this control's ActivePage to the view model property of the same name, so the
            // selected tab is stored in the view model and restored from it.
            DataBindings.Add(this.ViewModel.FieldName(v => v.ActivePage), ViewModel, (this.ViewModel.FieldName(v => v.ActivePage)));

            // Each block uses one property name twice: once to fetch the label text with its unit,
            // once to give the editor its range, mask and binding. Both lookups depend on
            // NumericEditViewModels having an entry for that name.
            string str = this.ViewModel.FieldName(v => v.DC_PowerRating);
            AddLabelTextWithUnit(UC1_PowerDcRating, str);
            AddNumericEditor(ued_PowerDcRating1, str);

            str = this.ViewModel.FieldName(v => v.AC_PowerRating);
            AddLabelTextWithUnit(UC1_PowerAcRating, str);
            AddNumericEditor(ued_PowerAcRating1, str);

            str = this.ViewModel.FieldName(v => v.StandbyConsumption);
            AddLabelTextWithUnit(UC1_StandByCons, str);
            AddNumericEditor(ued_StandByCons1, str);

            str = this.ViewModel.FieldName(v => v.NightConsumption);
            AddLabelTextWithUnit(UC1_NightCons, str);
            AddNumericEditor(ued_NightCons1, str);

            str = this.ViewModel.FieldName(v => v.MaxInputVoltageDC);
            AddLabelTextWithUnit(UC1_MaxUdcInput, str);
            AddNumericEditor(ued_MaxUdcInput1, str);

            str = this.ViewModel.FieldName(v => v.NominalVoltageDC);
            AddLabelTextWithUnit(UC1_NomUdc, str);
            AddNumericEditor(ued_NomUdc1, str);

            str = this.ViewModel.FieldName(v => v.MatchingEtaMPP20);
            AddLabelTextWithUnit(UC1_MatchingEta20, str);
            AddNumericEditor(ued_MatchingEta20_1, str);

            str = this.ViewModel.FieldName(v => v.MaxDC_Power);
            AddLabelTextWithUnit(UC1_MaxDC_Power, str);
            AddNumericEditor(ued_MaxDC_Power, str);

            str = this.ViewModel.FieldName(v => v.MaxAC_Power);
            AddLabelTextWithUnit(UC1_MaxAC_Power, str);
            AddNumericEditor(ued_MaxAC_Power, str);

            str = this.ViewModel.FieldName(v => v.FeedInFrom);
            AddLabelTextWithUnit(UC1_FeedInFrom, str);
            AddNumericEditor(ued_FeedInFrom, str);

            str = this.ViewModel.FieldName(v => v.MaxCurrentDC);
            AddLabelTextWithUnit(UC1_MaxInputCurrent, str);
            AddNumericEditor(ued_MaxInputCurrent, str);

            str = this.ViewModel.FieldName(v => v.DC_InputCount);
            AddLabelTextWithUnit(UC1_MaxInputs, str);
            AddNumericEditor(ued_MaxInputs, str);

            str = this.ViewModel.FieldName(v => v.MatchingEtaMPP100);
            AddLabelTextWithUnit(UC1_MatchingEta100, str);
            AddNumericEditor(ued_MatchingEta100, str);

            str = this.ViewModel.FieldName(v => v.ChangeOfEtaDependentOnVoltage);
            AddLabelTextWithUnit(UC1_ChangeOfEta, str);
            AddNumericEditor(ued_ChangeOfEta, str);

            // InitializeChart draws from EfficiencyPointsSpline, so the view model must already
            // hold those points here.
            InitializeDiagram();
            InitializeChart();

            // Runs before the grids get their data sources. Disabling acts on the controls
            // themselves, so it still holds after the grids are bound.
            this.SetReadonly(ViewModel.ReadOnly);

            // Grid verbinden
            this.ultraGridEfficiency.DataSource = this.ViewModel.EfficiencyPoints;
            // Grid so konfigurieren, dass das erste Element nur angeschaut werden kann
            this.ultraGridEfficiency.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.NoEdit;
            // Captions are set by position, which assumes the EfficiencyPoints items expose at
            // least two columns. Column 0 is the read-only input axis.
            this.ultraGridEfficiency.DisplayLayout.Bands[0].Columns[0].Header.Caption = Properties.Resources.RS_EtaDcDcNenn;
            this.ultraGridEfficiency.DisplayLayout.Bands[0].Columns[1].Header.Caption = Properties.Resources.RS_EtaInput;

            GenerateMPP_Grid();
            // Restliches initialisieren
            this.ued_NumberOfMPP_Tracker.Value = ViewModel.NumberOfMppTracker;
            this.comboBox_ParallelOperation.DataSource = this.ViewModel.ParallelModeCaptions;
            // Changing SelectedIndex raises SelectedIndexChanged. The focus guard in the handler
            // keeps this from being written back.
            this.comboBox_ParallelOperation.SelectedIndex = this.ViewModel.ParalellOperating;

            this.comboBox_NumberOfPhases.DataSource = this.ViewModel.GridConnectionCpations;
            // NumberOfPhases is 1-based and the combo index is 0-based, so 3 phases selects index
            // 2.
            this.comboBox_NumberOfPhases.SelectedIndex = this.ViewModel.NumberOfPhases - 1;

            // Both buttons are set explicitly so that exactly one shows checked, whichever value
            // the view model holds.
            this.radioButton_WithTransformer.Checked = this.ViewModel.WithTransformer;
            this.radioButton_WithoutTransformer.Checked = !this.ViewModel.WithTransformer;

            this.gridMPP.Tag = "MppGridCaptions";
            this.ultraGridEfficiency.Tag = "EfficiencyPolinomList";
        }

        /// <summary>
        /// Walks every descendant control except System.Windows.Forms.Label, including tab control,
        /// grids and editors, and sets Enabled to the opposite of value. Passing false enables them
        /// all again.
        /// </summary>
        private void SetReadonly(bool value)
        {
            foreach (Control control in QuareTix.Common.Forms.GuiConfig.GetAllControls(this).Where(c => !(c is System.Windows.Forms.Label)))
            {
                control.Enabled = !value;
            }
        }

        /// <summary>
        /// Builds a fresh table from ViewModel.MppTracker. It has four rows in a fixed order: max
        /// current, max power, U_MPP_Min and U_MPP_Max. gridMPP_AfterExitEditMode relies on this
        /// row order. With two trackers the columns are MPP_Tracker_Angaben, MPP_Tracker_1 and
        /// MPP_Tracker_2, and row 0 holds caption 0 followed by each tracker's
        /// MaxCurrentPerMPP_Tracker.
        /// </summary>
        void GenerateMPP_Grid()
        {
            // Clearing the source first makes the later assignment a fresh bind, so gridMPP raises
            // InitializeLayout again and column 0 is disabled once more.
            this.gridMPP.DataSource = null;

            DataTable aDataTable = new DataTable();
            aDataTable.Columns.Add("MPP_Tracker_Angaben", typeof(string));
            // Also marks the caption column read-only in the table, alongside the grid-level
            // disabling.
            aDataTable.Columns[0].ReadOnly = true;
            for (int i = 0; i < this.ViewModel.MppTracker.Count(); i++)
            {
                aDataTable.Columns.Add("MPP_Tracker_" + (i + 1), typeof(double));
            }
            // The caption is set inside the loop, so with zero trackers each row holds only a null
            // caption. MppGridCaptions needs at least four entries.
            object[] wa1 = new object[this.ViewModel.MppTracker.Count() + 1];
            for (int i = 0; i < this.ViewModel.MppTracker.Count(); i++)
            {
                wa1[0] = this.ViewModel.MppGridCaptions[0];
                wa1[i + 1] = this.ViewModel.MppTracker[i].MaxCurrentPerMPP_Tracker;
            }
            aDataTable.Rows.Add(wa1);

            object[] wa2 = new object[this.ViewModel.MppTracker.Count() + 1];
            for (int i = 0; i < this.ViewModel.MppTracker.Count(); i++)
            {
                wa2[0] = this.ViewModel.MppGridCaptions[1];
                wa2[i + 1] = this.ViewModel.MppTracker[i].MaxPowerPerMPP_Tracker;
            }
            aDataTable.Rows.Add(wa2);


            object[] wa3 = new object[this.ViewModel.MppTracker.Count() + 1];
            for (int i = 0; i < this.ViewModel.MppTracker.Count(); i++)
            {
                wa3[0] = this.ViewModel.MppGridCaptions[2];
                wa3[i + 1] = this.ViewModel.MppTracker[i].U_MPP_Min;
            }
            aDataTable.Rows.Add(wa3);

            object[] wa4 = new object[this.ViewModel.MppTracker.Count() + 1];
            for (int i = 0; i < this.ViewModel.MppTracker.Count(); i++)
            {
                wa4[0] = this.ViewModel.MppGridCaptions[3];
                wa4[i + 1] = this.ViewModel.MppTracker[i].U_MPP_Max;
            }
            aDataTable.Rows.Add(wa4);

            this.gridMPP.DataSource = aDataTable;
        }

        /// <summary>
        /// Attached to gridMPP's BeforeExitEditMode. It puts back the cell's original value when
        /// the text is not a number, is below 0.05 or is above 99999. Unparsable text leaves val at
        /// 0, so the 0.05 check also resets it. For example, "0.05" and "99999" are kept, while
        /// "-3" and "100000" are reverted.
        /// </summary>
        private void gridEfficiency_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            Infragistics.Win.UltraWinGrid.UltraGridCell aUltraGridCell = gridMPP.ActiveCell;
            double val = 0;
            if (!double.TryParse(aUltraGridCell.Text, out val))
                aUltraGridCell.Value = aUltraGridCell.OriginalValue;

            if (val < 0.05)
                aUltraGridCell.Value = aUltraGridCell.OriginalValue;

           
            if (val > 99999)
                aUltraGridCell.Value = aUltraGridCell.OriginalValue;
        }

        /// <summary>
        /// Runs after an efficiency cell is committed. The view model recalculates the spline from
        /// the edited points, and the chart is rebuilt from the new spline. Grid painting is
        /// suspended while this happens.
        /// </summary>
        private void gridEfficiency_AfterExitEditMode(object sender, EventArgs e)
        {
            this.ultraGridEfficiency.BeginUpdate();
            this.ViewModel.ReCalculateEfficiencyPointsSpline.Execute(null);

            InitializeChart();
            this.ultraGridEfficiency.EndUpdate();
        }

        /// <summary>
        /// Efficiency values are percentages, so anything outside 0..100 inclusive, or text that is
        /// not a number, is replaced by the cell's original value.
        /// </summary>
        private void gridEfficiency_BeforeExitEditMode_1(object sender, BeforeExitEditModeEventArgs e)
        {
            this.ultraGridEfficiency.BeginUpdate();
            Infragistics.Win.UltraWinGrid.UltraGridCell aUltraGridCell = ultraGridEfficiency.ActiveCell;
            double val = 0;
            if (!double.TryParse(aUltraGridCell.Text, out val))
                aUltraGridCell.Value = aUltraGridCell.OriginalValue;

            if (val < 0)
                aUltraGridCell.Value = aUltraGridCell.OriginalValue;

            if (val > 100)
                aUltraGridCell.Value = aUltraGridCell.OriginalValue;
            this.ultraGridEfficiency.EndUpdate();
        }

        /// <summary>
        /// The focus check means only user input rebuilds the grid. Setting the count from code, as
        /// Initialize does, skips all of this. The order matters: store the count, let the command
        /// resize MppTracker, then rebuild the table from the resized list.
        /// </summary>
        private void ued_NumberOfMPP_Tracker_ValueChanged(object sender, EventArgs e)
        {
            if (!this.ued_NumberOfMPP_Tracker.Focused)
                return;
            this.gridMPP.BeginUpdate();

            this.ViewModel.NumberOfMppTracker = this.ued_NumberOfMPP_Tracker.Value.ToInt();
            this.ViewModel.ChangeNumberOfMppTracker.Execute(null);
            GenerateMPP_Grid();
            this.gridMPP.EndUpdate();

        }

        /// <summary>
        /// The DataTable is a snapshot, not a live view of the view model. After the command
        /// changes the tracker values, the table has to be rebuilt to show them.
        /// </summary>
        private void button_Sync_Click(object sender, EventArgs e)
        {
            this.gridMPP.BeginUpdate();
            this.ViewModel.EqualizeAllMppTrackerValues.Execute(null);
            GenerateMPP_Grid();
            this.gridMPP.EndUpdate();
        }

        /// <summary>
        /// Converts the 0-based combo index back to a 1-based phase count. It acts only while the
        /// combo has focus.
        /// </summary>
        private void comboBox_NumberOfPhases_SelectedIndexChanged(object sender, EventArgs e)
        {
            if ((sender as Control).Focused)
                ViewModel.NumberOfPhases = Convert.ToInt32(comboBox_NumberOfPhases.SelectedIndex) + 1;

        }

        /// <summary>
        /// The combo index is stored directly as the parallel-operation mode.
        /// </summary>
        private void comboBox_ParallelOperation_SelectedIndexChanged(object sender, EventArgs e)
        {
            if ((sender as Control).Focused)
                ViewModel.ParalellOperating = Convert.ToInt32(comboBox_ParallelOperation.SelectedIndex);
        }
        /// <summary>
        /// Maps the edited cell back to the tracker list. The column index minus one gives the
        /// tracker, because column 0 holds captions, and the row selects the field. For example,
        /// column 2, row 3 sets MppTracker[1].U_MPP_Max. The text is converted to double and
        /// Round(2) is applied before storing.
        /// </summary>
        private void gridMPP_AfterExitEditMode(object sender, EventArgs e)
        {
            int wa1 = gridMPP.ActiveCell.Column.Index - 1;
            int wa2 = gridMPP.ActiveCell.Row.ListIndex;
            double wert = Convert.ToDouble(gridMPP.ActiveCell.Text).Round(2);
            switch (wa2)
            {
                case 0:
                    ViewModel.MppTracker[wa1].MaxCurrentPerMPP_Tracker = wert;

                    break;


                case 1:
                    ViewModel.MppTracker[wa1].MaxPowerPerMPP_Tracker = wert;
                    break;

                case 2:
                    ViewModel.MppTracker[wa1].U_MPP_Min = wert;
                    break;

                case 3:
                    ViewModel.MppTracker[wa1].U_MPP_Max = wert;
                    break;
            }
        }
        private void UpdateDataMppGrid()
        {
            DataTable data = this.gridMPP.DataSource as DataTable;
        }
        /// <summary>
        /// Stores the property name in Tag, then copies min, max, numeric type and mask from the
        /// view model's metadata. Nullable lets the editor be empty. Finally it binds Value to the
        /// property. Any exception, for example from missing metadata, shows a message and leaves
        /// the editor unbound.
        /// </summary>
        private void AddNumericEditor(UltraNumericEditor numericEditor, string propertyName)
        {
            try
            {
                numericEditor.Tag = propertyName;
                numericEditor.MinValue = this.ViewModel.NumericEditViewModels[propertyName].Min;
                numericEditor.MaxValue = this.ViewModel.NumericEditViewModels[propertyName].Max;
                numericEditor.PromptChar = ' ';
                numericEditor.Nullable = true;
                if (this.ViewModel.NumericEditViewModels[propertyName].FieldType.Equals(typeof(double)))
                    numericEditor.NumericType = NumericType.Double;
                else
                    numericEditor.NumericType = NumericType.Integer;
                numericEditor.MaskInput = this.ViewModel.NumericEditViewModels[propertyName].FieldMask;
                numericEditor.DataBindings.Add(new Binding("Value", this.ViewModel, propertyName));
            }
            catch (Exception ex)
            {
                MessageBox.Show((@"Fehler beim add Numeric :" + numericEditor.Name + " für " + propertyName + "  " + ex.Message));
            }
        }

        /// <summary>
        /// If the metadata lookup throws, a message is shown and the label text becomes empty.
        /// </summary>
        private void AddLabelTextWithUnit(Infragistics.Win.Misc.UltraLabel uncontrollLabel, string propertyName)
        {
            string text = "";
            try
            {
                text = this.ViewModel.NumericEditViewModels[propertyName].FieldDescriptionWithUnit;
            }
            catch (Exception)
            {
                MessageBox.Show("ResourceNamesAttribute für " + propertyName + " nicht gefunden");
            }
            uncontrollLabel.Text = text;
        }

        /// <summary>
        /// Sets the parts of the chart that do not depend on the data: tick style, axis titles,
        /// margins and the colour palette. It is called only from Initialize.
        /// </summary>
        private void InitializeDiagram()
        {
            ultraChartEfficiencyDiagram.Axis.X.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            ultraChartEfficiencyDiagram.Axis.Y.NumericAxisType = Infragistics.UltraChart.Shared.Styles.NumericAxisType.Linear;
            ultraChartEfficiencyDiagram.Axis.X.Visible = true;

            ultraChartEfficiencyDiagram.TitleLeft.Visible = true;
            ultraChartEfficiencyDiagram.TitleBottom.Visible = true;
            ultraChartEfficiencyDiagram.TitleLeft.HorizontalAlign = StringAlignment.Center;
            ultraChartEfficiencyDiagram.TitleBottom.HorizontalAlign = StringAlignment.Center;

            ultraChartEfficiencyDiagram.TitleBottom.Text = Properties.Resources.RS_EtaDcDcNenn;
            ultraChartEfficiencyDiagram.TitleLeft.Text = Properties.Resources.EtaUin;

            ultraChartEfficiencyDiagram.TitleBottom.Margins.Bottom = 2;
            ultraChartEfficiencyDiagram.TitleBottom.Margins.Top = 2;
            ultraChartEfficiencyDiagram.TitleBottom.Margins.Left = 2;
            ultraChartEfficiencyDiagram.TitleBottom.Margins.Right = 2;

            ultraChartEfficiencyDiagram.ColorModel.CustomPalette = ColorsPV.Instance.CustomChartPalette;
        }


        /// <summary>
        /// Switches the designer's line chart to a scatter-line chart and rebuilds its data on each
        /// call, both from Initialize and after every efficiency edit. The line layer gets an empty
        /// table, so the points come from the scatter table. That table takes X from Value1 and Y
        /// from Value2 rounded with Round(2).
        /// </summary>
        private void InitializeChart()
        {
            ultraChartEfficiencyDiagram.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ScatterLineChart;

            DataTable lineTable = new DataTable();
            DataTable scatterTable = new DataTable();

            scatterTable.Columns.Add(Properties.Resources.EtaDcAc_X, typeof(Double));
            scatterTable.Columns.Add(Properties.Resources.EtaDcAc_Y, typeof(Double));

            foreach (var p in this.ViewModel.EfficiencyPointsSpline)
            {
                if (ViewModel.EfficiencyPointsSpline.FirstOrDefault(ep => ep.Value1.Equals(p.Value1)) == null)
                    scatterTable.Rows.Add(0, p.Value2.Round(2));
                else
                    scatterTable.Rows.Add(p.Value1, p.Value2.Round(2));
            }

            ultraChartEfficiencyDiagram.ScatterLineChart.LineData.DataSource = lineTable;
            ultraChartEfficiencyDiagram.ScatterLineChart.LineData.SwapRowsAndColumns = true;
            ultraChartEfficiencyDiagram.ScatterLineChart.LineData.DataBind();

            //Punkte Graph
            ultraChartEfficiencyDiagram.ScatterLineChart.ScatterData.DataSource = scatterTable;
            ultraChartEfficiencyDiagram.ScatterLineChart.ScatterData.DataBind();

            // Column 0 is X and column 1 is Y, matching the order in which the scatter table's
            // columns were added.
            ultraChartEfficiencyDiagram.ScatterLineChart.Scatter.ColumnX = 0;
            ultraChartEfficiencyDiagram.ScatterLineChart.Scatter.ColumnY = 1;
            ultraChartEfficiencyDiagram.Data.DataBind();

            ultraChartEfficiencyDiagram.Axis.Y2.Visible = false;
            ultraChartEfficiencyDiagram.Axis.X2.Extent = 0;

            ultraChartEfficiencyDiagram.Tooltips.Format = TooltipStyle.ItemLabel;
            // Shows the item label, then the data value followed by a percent sign.
            ultraChartEfficiencyDiagram.Tooltips.FormatString = "<ITEM_LABEL> \r\n <DATA_VALUE>%";

            ultraChartEfficiencyDiagram.ScatterLineChart.Scatter.Icon = SymbolIcon.HollowCircle;
            ultraChartEfficiencyDiagram.ScatterLineChart.Scatter.IconSize = SymbolIconSize.Medium;
            
            
            InitilaizeChartValues();
        }

        /// <summary>
        /// Fixes both axes to 0..100, the same range the efficiency grid enforces on its values.
        /// </summary>
        private void InitilaizeChartValues()
        {
             ultraChartEfficiencyDiagram.Axis.X.RangeMax = 100.0;
             ultraChartEfficiencyDiagram.Axis.X.RangeMin = 0.0;
             ultraChartEfficiencyDiagram.Axis.Y.RangeMin = 0.0;
             ultraChartEfficiencyDiagram.Axis.Y.RangeMax = 100.0;
        }

        /// <summary>
        /// Wired to the Click event of both radio buttons. It always reads
        /// radioButton_WithTransformer, so clicking the other button stores false. The focus guard
        /// ignores clicks made from code.
        /// </summary>
        private void radioButton1_CheckedChanged(object sender, EventArgs e)
        {
            if (!(sender as Control).Focused)
                return;
            ViewModel.WithTransformer = radioButton_WithTransformer.Checked;
        }

        /// <summary>
        /// Disables the caption column each time gridMPP lays out a new data source, including
        /// after every GenerateMPP_Grid.
        /// </summary>
        private void gridMPP_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            gridMPP.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.Disabled;
        }

        /// <summary>
        /// Disposes the designer's component container when disposing is true, then lets the base
        /// class release the control and its children.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the tabs, layouts, grids and chart, and wires the events. gridMPP uses
        /// gridEfficiency_BeforeExitEditMode and gridMPP_AfterExitEditMode. ultraGridEfficiency
        /// uses gridEfficiency_BeforeExitEditMode_1 and gridEfficiency_AfterExitEditMode. Both
        /// radio buttons' Click events go to radioButton1_CheckedChanged.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlInverterGridConEdit));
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
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance14 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance15 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance16 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance17 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance18 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance19 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance20 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance21 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance22 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance23 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance24 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance25 = new Infragistics.Win.Appearance();
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement1 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.GradientEffect gradientEffect1 = new Infragistics.UltraChart.Resources.Appearance.GradientEffect();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab1 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab2 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab3 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            Infragistics.Win.UltraWinTabControl.UltraTab ultraTab4 = new Infragistics.Win.UltraWinTabControl.UltraTab();
            this.ultraTabPageControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.ultraTabPageControl2 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.UC1_ChangeOfEta = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_PowerDcRating = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_PowerAcRating = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_StandByCons = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_NightCons = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_MaxUdcInput = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_NomUdc = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_NumberOfPhases = new Infragistics.Win.Misc.UltraLabel();
            this.ued_PowerDcRating1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_PowerAcRating1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_StandByCons1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_NightCons1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_MaxUdcInput1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_NomUdc1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.comboBox_NumberOfPhases = new System.Windows.Forms.ComboBox();
            this.radioButton_WithTransformer = new System.Windows.Forms.RadioButton();
            this.radioButton_WithoutTransformer = new System.Windows.Forms.RadioButton();
            this.UC1_MaxDC_Power = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_MaxAC_Power = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_FeedInFrom = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_MaxInputCurrent = new Infragistics.Win.Misc.UltraLabel();
            this.UC1_MaxInputs = new Infragistics.Win.Misc.UltraLabel();
            this.ued_MaxDC_Power = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_MaxAC_Power = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_FeedInFrom = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_MaxInputCurrent = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_MaxInputs = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_ChangeOfEta = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ultraTabPageControl3 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.label_NumberOfMppTracker = new System.Windows.Forms.Label();
            this.gridMPP = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.label_ParallelOperation = new System.Windows.Forms.Label();
            this.comboBox_ParallelOperation = new System.Windows.Forms.ComboBox();
            this.label_MppInfo = new System.Windows.Forms.Label();
            this.UC1_MatchingEta20 = new Infragistics.Win.Misc.UltraLabel();
            this.ued_MatchingEta20_1 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.UC1_MatchingEta100 = new Infragistics.Win.Misc.UltraLabel();
            this.ued_MatchingEta100 = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ued_NumberOfMPP_Tracker = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.ultraTabPageControl4 = new Infragistics.Win.UltraWinTabControl.UltraTabPageControl();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.ultraGridEfficiency = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.ultraChartEfficiencyDiagram = new Infragistics.Win.UltraWinChart.UltraChart();
            this.ultraTabControl1 = new Infragistics.Win.UltraWinTabControl.UltraTabControl();
            this.ultraTabSharedControlsPage1 = new Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage();
            this.ultraTabPageControl2.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ued_PowerDcRating1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_PowerAcRating1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_StandByCons1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_NightCons1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxUdcInput1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_NomUdc1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxDC_Power)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxAC_Power)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_FeedInFrom)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxInputCurrent)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxInputs)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_ChangeOfEta)).BeginInit();
            this.ultraTabPageControl3.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridMPP)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MatchingEta20_1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MatchingEta100)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_NumberOfMPP_Tracker)).BeginInit();
            this.ultraTabPageControl4.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridEfficiency)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraChartEfficiencyDiagram)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).BeginInit();
            this.ultraTabControl1.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraTabPageControl1
            // 
            resources.ApplyResources(this.ultraTabPageControl1, "ultraTabPageControl1");
            this.ultraTabPageControl1.Name = "ultraTabPageControl1";
            // 
            // ultraTabPageControl2
            // 
            this.ultraTabPageControl2.Controls.Add(this.tableLayoutPanel1);
            resources.ApplyResources(this.ultraTabPageControl2, "ultraTabPageControl2");
            this.ultraTabPageControl2.Name = "ultraTabPageControl2";
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.UC1_ChangeOfEta, 1, 10);
            this.tableLayoutPanel1.Controls.Add(this.UC1_PowerDcRating, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.UC1_PowerAcRating, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.UC1_StandByCons, 1, 3);
            this.tableLayoutPanel1.Controls.Add(this.UC1_NightCons, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.UC1_MaxUdcInput, 1, 5);
            this.tableLayoutPanel1.Controls.Add(this.UC1_NomUdc, 1, 6);
            this.tableLayoutPanel1.Controls.Add(this.UC1_NumberOfPhases, 1, 7);
            this.tableLayoutPanel1.Controls.Add(this.ued_PowerDcRating1, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.ued_PowerAcRating1, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.ued_StandByCons1, 2, 3);
            this.tableLayoutPanel1.Controls.Add(this.ued_NightCons1, 2, 4);
            this.tableLayoutPanel1.Controls.Add(this.ued_MaxUdcInput1, 2, 5);
            this.tableLayoutPanel1.Controls.Add(this.ued_NomUdc1, 2, 6);
            this.tableLayoutPanel1.Controls.Add(this.comboBox_NumberOfPhases, 2, 7);
            this.tableLayoutPanel1.Controls.Add(this.radioButton_WithTransformer, 1, 9);
            this.tableLayoutPanel1.Controls.Add(this.radioButton_WithoutTransformer, 2, 9);
            this.tableLayoutPanel1.Controls.Add(this.UC1_MaxDC_Power, 3, 1);
            this.tableLayoutPanel1.Controls.Add(this.UC1_MaxAC_Power, 3, 2);
            this.tableLayoutPanel1.Controls.Add(this.UC1_FeedInFrom, 3, 3);
            this.tableLayoutPanel1.Controls.Add(this.UC1_MaxInputCurrent, 3, 4);
            this.tableLayoutPanel1.Controls.Add(this.UC1_MaxInputs, 3, 7);
            this.tableLayoutPanel1.Controls.Add(this.ued_MaxDC_Power, 4, 1);
            this.tableLayoutPanel1.Controls.Add(this.ued_MaxAC_Power, 4, 2);
            this.tableLayoutPanel1.Controls.Add(this.ued_FeedInFrom, 4, 3);
            this.tableLayoutPanel1.Controls.Add(this.ued_MaxInputCurrent, 4, 4);
            this.tableLayoutPanel1.Controls.Add(this.ued_MaxInputs, 4, 7);
            this.tableLayoutPanel1.Controls.Add(this.ued_ChangeOfEta, 4, 10);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // UC1_ChangeOfEta
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.UC1_ChangeOfEta.Appearance = appearance1;
            this.tableLayoutPanel1.SetColumnSpan(this.UC1_ChangeOfEta, 3);
            resources.ApplyResources(this.UC1_ChangeOfEta, "UC1_ChangeOfEta");
            this.UC1_ChangeOfEta.Name = "UC1_ChangeOfEta";
            // 
            // UC1_PowerDcRating
            // 
            resources.ApplyResources(this.UC1_PowerDcRating, "UC1_PowerDcRating");
            this.UC1_PowerDcRating.Name = "UC1_PowerDcRating";
            // 
            // UC1_PowerAcRating
            // 
            resources.ApplyResources(this.UC1_PowerAcRating, "UC1_PowerAcRating");
            this.UC1_PowerAcRating.Name = "UC1_PowerAcRating";
            // 
            // UC1_StandByCons
            // 
            resources.ApplyResources(this.UC1_StandByCons, "UC1_StandByCons");
            this.UC1_StandByCons.Name = "UC1_StandByCons";
            // 
            // UC1_NightCons
            // 
            resources.ApplyResources(this.UC1_NightCons, "UC1_NightCons");
            this.UC1_NightCons.Name = "UC1_NightCons";
            // 
            // UC1_MaxUdcInput
            // 
            resources.ApplyResources(this.UC1_MaxUdcInput, "UC1_MaxUdcInput");
            this.UC1_MaxUdcInput.Name = "UC1_MaxUdcInput";
            // 
            // UC1_NomUdc
            // 
            resources.ApplyResources(this.UC1_NomUdc, "UC1_NomUdc");
            this.UC1_NomUdc.Name = "UC1_NomUdc";
            // 
            // UC1_NumberOfPhases
            // 
            resources.ApplyResources(this.UC1_NumberOfPhases, "UC1_NumberOfPhases");
            this.UC1_NumberOfPhases.Name = "UC1_NumberOfPhases";
            // 
            // ued_PowerDcRating1
            // 
            resources.ApplyResources(this.ued_PowerDcRating1, "ued_PowerDcRating1");
            this.ued_PowerDcRating1.Name = "ued_PowerDcRating1";
            // 
            // ued_PowerAcRating1
            // 
            resources.ApplyResources(this.ued_PowerAcRating1, "ued_PowerAcRating1");
            this.ued_PowerAcRating1.Name = "ued_PowerAcRating1";
            // 
            // ued_StandByCons1
            // 
            resources.ApplyResources(this.ued_StandByCons1, "ued_StandByCons1");
            this.ued_StandByCons1.Name = "ued_StandByCons1";
            // 
            // ued_NightCons1
            // 
            resources.ApplyResources(this.ued_NightCons1, "ued_NightCons1");
            this.ued_NightCons1.Name = "ued_NightCons1";
            // 
            // ued_MaxUdcInput1
            // 
            resources.ApplyResources(this.ued_MaxUdcInput1, "ued_MaxUdcInput1");
            this.ued_MaxUdcInput1.Name = "ued_MaxUdcInput1";
            // 
            // ued_NomUdc1
            // 
            resources.ApplyResources(this.ued_NomUdc1, "ued_NomUdc1");
            this.ued_NomUdc1.Name = "ued_NomUdc1";
            // 
            // comboBox_NumberOfPhases
            // 
            this.comboBox_NumberOfPhases.FormattingEnabled = true;
            resources.ApplyResources(this.comboBox_NumberOfPhases, "comboBox_NumberOfPhases");
            this.comboBox_NumberOfPhases.Name = "comboBox_NumberOfPhases";
            this.comboBox_NumberOfPhases.SelectedIndexChanged += new System.EventHandler(this.comboBox_NumberOfPhases_SelectedIndexChanged);
            // 
            // radioButton_WithTransformer
            // 
            resources.ApplyResources(this.radioButton_WithTransformer, "radioButton_WithTransformer");
            this.radioButton_WithTransformer.Name = "radioButton_WithTransformer";
            this.radioButton_WithTransformer.TabStop = true;
            this.radioButton_WithTransformer.UseVisualStyleBackColor = true;
            this.radioButton_WithTransformer.Click += new System.EventHandler(this.radioButton1_CheckedChanged);
            // 
            // radioButton_WithoutTransformer
            // 
            resources.ApplyResources(this.radioButton_WithoutTransformer, "radioButton_WithoutTransformer");
            this.radioButton_WithoutTransformer.Name = "radioButton_WithoutTransformer";
            this.radioButton_WithoutTransformer.TabStop = true;
            this.radioButton_WithoutTransformer.UseVisualStyleBackColor = true;
            this.radioButton_WithoutTransformer.Click += new System.EventHandler(this.radioButton1_CheckedChanged);
            // 
            // UC1_MaxDC_Power
            // 
            resources.ApplyResources(this.UC1_MaxDC_Power, "UC1_MaxDC_Power");
            this.UC1_MaxDC_Power.Name = "UC1_MaxDC_Power";
            // 
            // UC1_MaxAC_Power
            // 
            resources.ApplyResources(this.UC1_MaxAC_Power, "UC1_MaxAC_Power");
            this.UC1_MaxAC_Power.Name = "UC1_MaxAC_Power";
            // 
            // UC1_FeedInFrom
            // 
            resources.ApplyResources(this.UC1_FeedInFrom, "UC1_FeedInFrom");
            this.UC1_FeedInFrom.Name = "UC1_FeedInFrom";
            // 
            // UC1_MaxInputCurrent
            // 
            resources.ApplyResources(this.UC1_MaxInputCurrent, "UC1_MaxInputCurrent");
            this.UC1_MaxInputCurrent.Name = "UC1_MaxInputCurrent";
            // 
            // UC1_MaxInputs
            // 
            resources.ApplyResources(this.UC1_MaxInputs, "UC1_MaxInputs");
            this.UC1_MaxInputs.Name = "UC1_MaxInputs";
            // 
            // ued_MaxDC_Power
            // 
            resources.ApplyResources(this.ued_MaxDC_Power, "ued_MaxDC_Power");
            this.ued_MaxDC_Power.Name = "ued_MaxDC_Power";
            // 
            // ued_MaxAC_Power
            // 
            resources.ApplyResources(this.ued_MaxAC_Power, "ued_MaxAC_Power");
            this.ued_MaxAC_Power.Name = "ued_MaxAC_Power";
            // 
            // ued_FeedInFrom
            // 
            resources.ApplyResources(this.ued_FeedInFrom, "ued_FeedInFrom");
            this.ued_FeedInFrom.Name = "ued_FeedInFrom";
            // 
            // ued_MaxInputCurrent
            // 
            resources.ApplyResources(this.ued_MaxInputCurrent, "ued_MaxInputCurrent");
            this.ued_MaxInputCurrent.Name = "ued_MaxInputCurrent";
            // 
            // ued_MaxInputs
            // 
            resources.ApplyResources(this.ued_MaxInputs, "ued_MaxInputs");
            this.ued_MaxInputs.Name = "ued_MaxInputs";
            // 
            // ued_ChangeOfEta
            // 
            resources.ApplyResources(this.ued_ChangeOfEta, "ued_ChangeOfEta");
            this.ued_ChangeOfEta.Name = "ued_ChangeOfEta";
            // 
            // ultraTabPageControl3
            // 
            this.ultraTabPageControl3.Controls.Add(this.tableLayoutPanel2);
            resources.ApplyResources(this.ultraTabPageControl3, "ultraTabPageControl3");
            this.ultraTabPageControl3.Name = "ultraTabPageControl3";
            // 
            // tableLayoutPanel2
            // 
            resources.ApplyResources(this.tableLayoutPanel2, "tableLayoutPanel2");
            this.tableLayoutPanel2.Controls.Add(this.label_NumberOfMppTracker, 1, 5);
            this.tableLayoutPanel2.Controls.Add(this.gridMPP, 1, 6);
            this.tableLayoutPanel2.Controls.Add(this.label_ParallelOperation, 1, 4);
            this.tableLayoutPanel2.Controls.Add(this.comboBox_ParallelOperation, 2, 4);
            this.tableLayoutPanel2.Controls.Add(this.label_MppInfo, 1, 1);
            this.tableLayoutPanel2.Controls.Add(this.UC1_MatchingEta20, 1, 2);
            this.tableLayoutPanel2.Controls.Add(this.ued_MatchingEta20_1, 2, 2);
            this.tableLayoutPanel2.Controls.Add(this.UC1_MatchingEta100, 1, 3);
            this.tableLayoutPanel2.Controls.Add(this.ued_MatchingEta100, 2, 3);
            this.tableLayoutPanel2.Controls.Add(this.ued_NumberOfMPP_Tracker, 2, 5);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            // 
            // label_NumberOfMppTracker
            // 
            resources.ApplyResources(this.label_NumberOfMppTracker, "label_NumberOfMppTracker");
            this.label_NumberOfMppTracker.Name = "label_NumberOfMppTracker";
            // 
            // gridMPP
            // 
            this.tableLayoutPanel2.SetColumnSpan(this.gridMPP, 2);
            appearance2.BackColor = System.Drawing.SystemColors.Window;
            appearance2.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Appearance = appearance2;
            this.gridMPP.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.gridMPP.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gridMPP.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.gridMPP.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.ExtendFirstCell;
            appearance3.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance3.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance3.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.GroupByBox.Appearance = appearance3;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.GroupByBox.BandLabelAppearance = appearance4;
            this.gridMPP.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance5.BackColor2 = System.Drawing.SystemColors.Control;
            appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance5.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.GroupByBox.PromptAppearance = appearance5;
            this.gridMPP.DisplayLayout.MaxColScrollRegions = 1;
            this.gridMPP.DisplayLayout.MaxRowScrollRegions = 1;
            appearance6.BackColor = System.Drawing.SystemColors.Window;
            appearance6.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.ActiveCellAppearance = appearance6;
            appearance7.BackColor = System.Drawing.SystemColors.Highlight;
            appearance7.ForeColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.ActiveRowAppearance = appearance7;
            this.gridMPP.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.gridMPP.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.gridMPP.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.gridMPP.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.gridMPP.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.gridMPP.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.gridMPP.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gridMPP.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance8.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.CardAreaAppearance = appearance8;
            appearance9.BorderColor = System.Drawing.Color.Silver;
            appearance9.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.CellAppearance = appearance9;
            this.gridMPP.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.gridMPP.DisplayLayout.Override.CellPadding = 0;
            this.gridMPP.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance10.BackColor = System.Drawing.SystemColors.Control;
            appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance10.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            resources.ApplyResources(appearance10, "appearance10");
            appearance10.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.GroupByRowAppearance = appearance10;
            resources.ApplyResources(appearance11, "appearance11");
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            appearance11.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.HeaderAppearance = appearance11;
            this.gridMPP.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.gridMPP.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            this.gridMPP.DisplayLayout.Override.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            appearance12.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            resources.ApplyResources(appearance12, "appearance12");
            appearance12.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.RowAppearance = appearance12;
            this.gridMPP.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.DisableFilteredOutRows;
            this.gridMPP.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.gridMPP.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.gridMPP.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.gridMPP.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance13.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(appearance13.FontData, "appearance13.FontData");
            resources.ApplyResources(appearance13, "appearance13");
            appearance13.ForceApplyResources = "FontData|";
            this.gridMPP.DisplayLayout.Override.TemplateAddRowAppearance = appearance13;
            this.gridMPP.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.gridMPP.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.gridMPP, "gridMPP");
            this.gridMPP.Name = "gridMPP";
            this.gridMPP.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gridMPP_InitializeLayout);
            this.gridMPP.AfterExitEditMode += new System.EventHandler(this.gridMPP_AfterExitEditMode);
            this.gridMPP.BeforeExitEditMode += new Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventHandler(this.gridEfficiency_BeforeExitEditMode);
            // 
            // label_ParallelOperation
            // 
            resources.ApplyResources(this.label_ParallelOperation, "label_ParallelOperation");
            this.label_ParallelOperation.Name = "label_ParallelOperation";
            // 
            // comboBox_ParallelOperation
            // 
            resources.ApplyResources(this.comboBox_ParallelOperation, "comboBox_ParallelOperation");
            this.comboBox_ParallelOperation.FormattingEnabled = true;
            this.comboBox_ParallelOperation.Name = "comboBox_ParallelOperation";
            this.comboBox_ParallelOperation.SelectedIndexChanged += new System.EventHandler(this.comboBox_ParallelOperation_SelectedIndexChanged);
            // 
            // label_MppInfo
            // 
            resources.ApplyResources(this.label_MppInfo, "label_MppInfo");
            this.tableLayoutPanel2.SetColumnSpan(this.label_MppInfo, 2);
            this.label_MppInfo.ForeColor = System.Drawing.SystemColors.InactiveCaption;
            this.label_MppInfo.Name = "label_MppInfo";
            // 
            // UC1_MatchingEta20
            // 
            resources.ApplyResources(this.UC1_MatchingEta20, "UC1_MatchingEta20");
            this.UC1_MatchingEta20.Name = "UC1_MatchingEta20";
            // 
            // ued_MatchingEta20_1
            // 
            resources.ApplyResources(this.ued_MatchingEta20_1, "ued_MatchingEta20_1");
            this.ued_MatchingEta20_1.Name = "ued_MatchingEta20_1";
            // 
            // UC1_MatchingEta100
            // 
            resources.ApplyResources(this.UC1_MatchingEta100, "UC1_MatchingEta100");
            this.UC1_MatchingEta100.Name = "UC1_MatchingEta100";
            // 
            // ued_MatchingEta100
            // 
            resources.ApplyResources(this.ued_MatchingEta100, "ued_MatchingEta100");
            this.ued_MatchingEta100.Name = "ued_MatchingEta100";
            // 
            // ued_NumberOfMPP_Tracker
            // 
            resources.ApplyResources(this.ued_NumberOfMPP_Tracker, "ued_NumberOfMPP_Tracker");
            this.ued_NumberOfMPP_Tracker.MaxValue = 100;
            this.ued_NumberOfMPP_Tracker.MinValue = 1;
            this.ued_NumberOfMPP_Tracker.Name = "ued_NumberOfMPP_Tracker";
            this.ued_NumberOfMPP_Tracker.ValueChanged += new System.EventHandler(this.ued_NumberOfMPP_Tracker_ValueChanged);
            // 
            // ultraTabPageControl4
            // 
            this.ultraTabPageControl4.Controls.Add(this.tableLayoutPanel3);
            resources.ApplyResources(this.ultraTabPageControl4, "ultraTabPageControl4");
            this.ultraTabPageControl4.Name = "ultraTabPageControl4";
            // 
            // tableLayoutPanel3
            // 
            resources.ApplyResources(this.tableLayoutPanel3, "tableLayoutPanel3");
            this.tableLayoutPanel3.Controls.Add(this.ultraGridEfficiency, 3, 1);
            this.tableLayoutPanel3.Controls.Add(this.ultraChartEfficiencyDiagram, 1, 1);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            // 
            // ultraGridEfficiency
            // 
            this.tableLayoutPanel3.SetColumnSpan(this.ultraGridEfficiency, 2);
            appearance14.BackColor = System.Drawing.SystemColors.Window;
            appearance14.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance14.FontData, "appearance14.FontData");
            resources.ApplyResources(appearance14, "appearance14");
            appearance14.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Appearance = appearance14;
            this.ultraGridEfficiency.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.ultraGridEfficiency.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraGridEfficiency.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridEfficiency.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.ExtendFirstCell;
            appearance15.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance15.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance15.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance15.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance15.FontData, "appearance15.FontData");
            resources.ApplyResources(appearance15, "appearance15");
            appearance15.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.GroupByBox.Appearance = appearance15;
            appearance16.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance16.FontData, "appearance16.FontData");
            resources.ApplyResources(appearance16, "appearance16");
            appearance16.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.GroupByBox.BandLabelAppearance = appearance16;
            this.ultraGridEfficiency.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance17.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance17.BackColor2 = System.Drawing.SystemColors.Control;
            appearance17.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance17.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance17.FontData, "appearance17.FontData");
            resources.ApplyResources(appearance17, "appearance17");
            appearance17.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.GroupByBox.PromptAppearance = appearance17;
            this.ultraGridEfficiency.DisplayLayout.MaxColScrollRegions = 1;
            this.ultraGridEfficiency.DisplayLayout.MaxRowScrollRegions = 1;
            appearance18.BackColor = System.Drawing.SystemColors.Window;
            appearance18.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(appearance18.FontData, "appearance18.FontData");
            resources.ApplyResources(appearance18, "appearance18");
            appearance18.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.ActiveCellAppearance = appearance18;
            appearance19.BackColor = System.Drawing.SystemColors.Highlight;
            appearance19.ForeColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(appearance19.FontData, "appearance19.FontData");
            resources.ApplyResources(appearance19, "appearance19");
            appearance19.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.ActiveRowAppearance = appearance19;
            this.ultraGridEfficiency.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.ultraGridEfficiency.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ultraGridEfficiency.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.ultraGridEfficiency.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ultraGridEfficiency.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridEfficiency.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridEfficiency.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ultraGridEfficiency.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance20.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance20.FontData, "appearance20.FontData");
            resources.ApplyResources(appearance20, "appearance20");
            appearance20.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.CardAreaAppearance = appearance20;
            appearance21.BorderColor = System.Drawing.Color.Silver;
            appearance21.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            resources.ApplyResources(appearance21.FontData, "appearance21.FontData");
            resources.ApplyResources(appearance21, "appearance21");
            appearance21.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.CellAppearance = appearance21;
            this.ultraGridEfficiency.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ultraGridEfficiency.DisplayLayout.Override.CellPadding = 0;
            this.ultraGridEfficiency.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance22.BackColor = System.Drawing.SystemColors.Control;
            appearance22.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance22.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance22.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance22.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance22.FontData, "appearance22.FontData");
            resources.ApplyResources(appearance22, "appearance22");
            appearance22.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.GroupByRowAppearance = appearance22;
            resources.ApplyResources(appearance23, "appearance23");
            resources.ApplyResources(appearance23.FontData, "appearance23.FontData");
            appearance23.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.HeaderAppearance = appearance23;
            this.ultraGridEfficiency.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle;
            this.ultraGridEfficiency.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            this.ultraGridEfficiency.DisplayLayout.Override.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.Always;
            appearance24.BackColor = System.Drawing.SystemColors.Window;
            appearance24.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance24.FontData, "appearance24.FontData");
            resources.ApplyResources(appearance24, "appearance24");
            appearance24.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.RowAppearance = appearance24;
            this.ultraGridEfficiency.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.DisableFilteredOutRows;
            this.ultraGridEfficiency.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridEfficiency.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ultraGridEfficiency.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.ultraGridEfficiency.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance25.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(appearance25.FontData, "appearance25.FontData");
            resources.ApplyResources(appearance25, "appearance25");
            appearance25.ForceApplyResources = "FontData|";
            this.ultraGridEfficiency.DisplayLayout.Override.TemplateAddRowAppearance = appearance25;
            this.ultraGridEfficiency.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ultraGridEfficiency.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.ultraGridEfficiency, "ultraGridEfficiency");
            this.ultraGridEfficiency.Name = "ultraGridEfficiency";
            this.tableLayoutPanel3.SetRowSpan(this.ultraGridEfficiency, 5);
            this.ultraGridEfficiency.AfterExitEditMode += new System.EventHandler(this.gridEfficiency_AfterExitEditMode);
            this.ultraGridEfficiency.BeforeExitEditMode += new Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventHandler(this.gridEfficiency_BeforeExitEditMode_1);
            // 
            // ultraChartEfficiencyDiagram
            // 
            this.ultraChartEfficiencyDiagram.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.LineChart;
            this.ultraChartEfficiencyDiagram.Axis.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            paintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement1.Fill = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            this.ultraChartEfficiencyDiagram.Axis.PE = paintElement1;
            this.ultraChartEfficiencyDiagram.Axis.X.Extent = 25;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.Flip = true;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.OrientationAngle = 180;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.X.LineThickness = 1;
            this.ultraChartEfficiencyDiagram.Axis.X.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiencyDiagram.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.X.MajorGridLines.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.X.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiencyDiagram.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.X.MinorGridLines.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.X.RangeMax = 100D;
            this.ultraChartEfficiencyDiagram.Axis.X.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.ultraChartEfficiencyDiagram.Axis.X.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.VerticalLeftFacing;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.X2.Labels.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.X2.LineThickness = 1;
            this.ultraChartEfficiencyDiagram.Axis.X2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiencyDiagram.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.X2.MajorGridLines.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.X2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiencyDiagram.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.X2.MinorGridLines.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiencyDiagram.Axis.X2.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Y.Extent = 23;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>";
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Y.LineThickness = 1;
            this.ultraChartEfficiencyDiagram.Axis.Y.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiencyDiagram.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Y.MajorGridLines.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.Y.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiencyDiagram.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Y.MinorGridLines.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Y.RangeMax = 100D;
            this.ultraChartEfficiencyDiagram.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.ultraChartEfficiencyDiagram.Axis.Y.TickmarkInterval = 10D;
            this.ultraChartEfficiencyDiagram.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiencyDiagram.Axis.Y.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>";
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Labels.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Y2.LineThickness = 1;
            this.ultraChartEfficiencyDiagram.Axis.Y2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiencyDiagram.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Y2.MajorGridLines.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.Y2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiencyDiagram.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Y2.MinorGridLines.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Y2.TickmarkInterval = 50D;
            this.ultraChartEfficiencyDiagram.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiencyDiagram.Axis.Y2.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Z.Labels.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Z.LineThickness = 1;
            this.ultraChartEfficiencyDiagram.Axis.Z.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiencyDiagram.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Z.MajorGridLines.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.Z.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiencyDiagram.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Z.MinorGridLines.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiencyDiagram.Axis.Z.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.None;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Labels.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Z2.LineThickness = 1;
            this.ultraChartEfficiencyDiagram.Axis.Z2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiencyDiagram.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Z2.MajorGridLines.Visible = true;
            this.ultraChartEfficiencyDiagram.Axis.Z2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiencyDiagram.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiencyDiagram.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiencyDiagram.Axis.Z2.MinorGridLines.Visible = false;
            this.ultraChartEfficiencyDiagram.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiencyDiagram.Axis.Z2.Visible = false;
            resources.ApplyResources(this.ultraChartEfficiencyDiagram, "ultraChartEfficiencyDiagram");
            this.ultraChartEfficiencyDiagram.Border.Color = System.Drawing.Color.Transparent;
            this.ultraChartEfficiencyDiagram.ColorModel.AlphaLevel = ((byte)(150));
            this.ultraChartEfficiencyDiagram.ColorModel.ColorBegin = System.Drawing.Color.Pink;
            this.ultraChartEfficiencyDiagram.ColorModel.ColorEnd = System.Drawing.Color.DarkRed;
            this.ultraChartEfficiencyDiagram.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear;
            this.tableLayoutPanel3.SetColumnSpan(this.ultraChartEfficiencyDiagram, 2);
            this.ultraChartEfficiencyDiagram.Effects.Effects.Add(gradientEffect1);
            this.ultraChartEfficiencyDiagram.Name = "ultraChartEfficiencyDiagram";
            this.tableLayoutPanel3.SetRowSpan(this.ultraChartEfficiencyDiagram, 5);
            this.ultraChartEfficiencyDiagram.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.TitleBottom.Text = resources.GetString("ultraChartEfficiencyDiagram.TitleBottom.Text");
            this.ultraChartEfficiencyDiagram.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.TitleLeft.Text = resources.GetString("ultraChartEfficiencyDiagram.TitleLeft.Text");
            this.ultraChartEfficiencyDiagram.TitleLeft.Visible = true;
            this.ultraChartEfficiencyDiagram.TitleTop.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiencyDiagram.TitleTop.Text = resources.GetString("ultraChartEfficiencyDiagram.TitleTop.Text");
            this.ultraChartEfficiencyDiagram.TitleTop.Visible = false;
            this.ultraChartEfficiencyDiagram.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiencyDiagram.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray;
            // 
            // ultraTabControl1
            // 
            this.ultraTabControl1.Controls.Add(this.ultraTabSharedControlsPage1);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl1);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl2);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl3);
            this.ultraTabControl1.Controls.Add(this.ultraTabPageControl4);
            resources.ApplyResources(this.ultraTabControl1, "ultraTabControl1");
            this.ultraTabControl1.Name = "ultraTabControl1";
            this.ultraTabControl1.SharedControlsPage = this.ultraTabSharedControlsPage1;
            this.ultraTabControl1.Style = Infragistics.Win.UltraWinTabControl.UltraTabControlStyle.Office2007Ribbon;
            ultraTab1.TabPage = this.ultraTabPageControl1;
            ultraTab2.TabPage = this.ultraTabPageControl2;
            resources.ApplyResources(ultraTab2, "ultraTab2");
            ultraTab2.ForceApplyResources = "";
            ultraTab3.TabPage = this.ultraTabPageControl3;
            resources.ApplyResources(ultraTab3, "ultraTab3");
            ultraTab3.ForceApplyResources = "";
            ultraTab4.TabPage = this.ultraTabPageControl4;
            resources.ApplyResources(ultraTab4, "ultraTab4");
            ultraTab4.ForceApplyResources = "";
            this.ultraTabControl1.Tabs.AddRange(new Infragistics.Win.UltraWinTabControl.UltraTab[] {
            ultraTab1,
            ultraTab2,
            ultraTab3,
            ultraTab4});
            // 
            // ultraTabSharedControlsPage1
            // 
            resources.ApplyResources(this.ultraTabSharedControlsPage1, "ultraTabSharedControlsPage1");
            this.ultraTabSharedControlsPage1.Name = "ultraTabSharedControlsPage1";
            // 
            // UserControlInverterGridConEdit
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ultraTabControl1);
            this.Name = "UserControlInverterGridConEdit";
            this.ultraTabPageControl2.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ued_PowerDcRating1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_PowerAcRating1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_StandByCons1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_NightCons1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxUdcInput1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_NomUdc1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxDC_Power)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxAC_Power)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_FeedInFrom)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxInputCurrent)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MaxInputs)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_ChangeOfEta)).EndInit();
            this.ultraTabPageControl3.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gridMPP)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MatchingEta20_1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_MatchingEta100)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ued_NumberOfMPP_Tracker)).EndInit();
            this.ultraTabPageControl4.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridEfficiency)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraChartEfficiencyDiagram)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraTabControl1)).EndInit();
            this.ultraTabControl1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
