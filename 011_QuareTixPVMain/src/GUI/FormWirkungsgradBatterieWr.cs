/*
 * Shows a dialog where a user edits an efficiency curve held as a sorted map from load fraction to
 * efficiency fraction. The constructor copies the map into a grid as percentages. Each finished
 * cell edit redraws a chart that traces a spline through the points. OK writes the grid back into
 * the caller's map instance, first clearing it and then refilling it. Cancel leaves that map
 * untouched, and the default buttons read or write a separate model through the serialization
 * helpers.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.Win;
using Infragistics.Win.UltraWinChart;
using Infragistics.Win.UltraWinGrid;
using QuareTix.PV.Main.Battery;

namespace QuareTix.PV.Main.GUI
{
    public class FormWirkungsgradBatterieWr : Form
    {
        /// <summary>
        /// Grid rows in percent, rebuilt by every loadData call; save converts them back to
        /// fractions, and updateChart reads them in order.
        /// </summary>
        ObservableCollection<TupelViewModel<double, double>> values;
        /// <summary>
        /// The caller's map, kept so buttonOk can refill that same instance in place.
        /// </summary>
        SortedDictionary<double, double> mModel;

        /// <summary>
        /// The chart setup runs before loadData, because loadData ends by binding data to the chart
        /// through updateChart.
        /// </summary>
        public FormWirkungsgradBatterieWr(SortedDictionary<double, double> model)
        {
            InitializeComponent();
            
            GuiConfig.Instance.ConfigureControls(this);

            this.mModel = model;
            Text = Resources.RS_Wirkungsgrad_Batteriewechselrichter;

            initializeChart();

            loadData(model);            
        }

        /// <summary>
        /// Replaces the grid source with a new collection each time and scales both values by 100,
        /// so key 0.5 with value 0.95 becomes the row (50, 95); rows keep the map's ascending key
        /// order.
        /// </summary>
        private void loadData(SortedDictionary<double, double> model)
        {
            values = new ObservableCollection<TupelViewModel<double, double>>();

            foreach (var tupel in model)
            {
                values.Add(new TupelViewModel<double, double>()
                {
                    Value1 = tupel.Key * 100, Value2 = tupel.Value * 100
                });
            }

            // The header captions below index Bands[0].Columns, which are populated only once a
            // data source is bound.
            ultraGridValues.DataSource = values;

            ultraGridValues.DisplayLayout.Bands[0].Columns[0].Header.Caption = Resources.RS_Auslastung +" [%]";
            ultraGridValues.DisplayLayout.Bands[0].Columns[1].Header.Caption = Resources.RS_Wirkungsgrad +" [%]"; 

            updateChart();
        }
 
        /// <summary>
        /// Replaces several designer settings: the X range becomes a custom 0 to 125 instead of the
        /// designer's 100, and the chart type becomes ScatterLineChart.
        /// </summary>
        private void initializeChart()
        {
            // set axis style
            ultraChartEfficiency.Axis.X.TickmarkStyle = AxisTickStyle.Smart;
            ultraChartEfficiency.Axis.Y.NumericAxisType = NumericAxisType.Linear;
            ultraChartEfficiency.Axis.X.Visible = true;
            ultraChartEfficiency.Axis.X.RangeMin = 0;
            ultraChartEfficiency.Axis.X.RangeMax = 125;
            ultraChartEfficiency.Axis.X.RangeType = AxisRangeType.Custom;
            // Set the axis titles
            ultraChartEfficiency.TitleLeft.Visible = true;
            ultraChartEfficiency.TitleBottom.Visible = true;
            // set alignment
            ultraChartEfficiency.TitleLeft.HorizontalAlign = StringAlignment.Center;
            ultraChartEfficiency.TitleBottom.HorizontalAlign = StringAlignment.Center;
            // edit bottom title
            ultraChartEfficiency.TitleBottom.Margins.Bottom = 2;
            ultraChartEfficiency.TitleBottom.Margins.Top = 2;
            ultraChartEfficiency.TitleBottom.Margins.Left = 2;
            ultraChartEfficiency.TitleBottom.Margins.Right = 2;
            ultraChartEfficiency.ChartType = ChartType.ScatterLineChart;

            // An empty table is bound here, so the chart has a source before updateChart supplies
            // real rows.
            var dt = new DataTable();
            ultraChartEfficiency.ScatterLineChart.LineData.DataSource = dt;
            ultraChartEfficiency.ScatterLineChart.LineData.SwapRowsAndColumns = true;
            ultraChartEfficiency.ScatterLineChart.LineData.DataBind();
            ultraChartEfficiency.ScatterLineChart.ScatterData.DataBind();
            // Columns 0 and 1 match the load and efficiency columns that updateChart puts in its
            // table.
            ultraChartEfficiency.ScatterLineChart.Scatter.ColumnX = 0;
            ultraChartEfficiency.ScatterLineChart.Scatter.ColumnY = 1;
            ultraChartEfficiency.Data.DataBind();
            // not visible
            ultraChartEfficiency.Axis.Y2.Visible = false;
            ultraChartEfficiency.Axis.X2.Extent = 0;
            // set the chart ToolTip
            ultraChartEfficiency.Tooltips.Format = TooltipStyle.DataXAndY;
            ultraChartEfficiency.Tooltips.FormatString = "<DATA_X>%; <DATA_Y>%";
            ultraChartEfficiency.ScatterLineChart.Scatter.Icon = SymbolIcon.Circle;
            ultraChartEfficiency.ScatterLineChart.Scatter.IconSize = SymbolIconSize.Medium;

            ultraChartEfficiency.ColorModel.CustomPalette = ColorsPV.Instance.CustomChartPalette;
            ultraChartEfficiency.TitleBottom.Text = Resources.RS_Auslastung + " [%]" + "\r\n(" + Resources.RS_Leistung_zu_Nennleistung + ")";
            ultraChartEfficiency.TitleLeft.Text = Resources.RS_Wirkungsgrad +" [%]";
        }

        /// <summary>
        /// Samples a spline through the grid points at every whole load percent and binds the
        /// result to the chart.
        /// </summary>
        private void updateChart()
        {
            DataTable table = new DataTable();
            table.Columns.Add(Resources.RS_Auslastung, typeof(Double));
            table.Columns.Add(Resources.RS_Wirkungsgrad, typeof(Double));

            // With no rows the method returns before binding, so the chart keeps whatever it
            // showed before.
            if (values.Count == 0)
                return;

            double[] x = new double[values.Count];
            double[] y = new double[values.Count];

            int counter = 0;
            foreach (var item in values)
            {
                x[counter] = item.Value1;
                y[counter] = item.Value2;

                counter++;
            }

            Spline spline = new Spline(x, y);
            
            // The upper bound is the last row's load, which is the largest because rows follow
            // ascending key order; a last load of 100 yields 101 rows (0 to 100), while 99.5 stops
            // at 99.
            for (int i = 0; i <= values.Last().Value1; i++)
            {
                table.Rows.Add(i, spline.GetY(i).Round(0));
            }

            ultraChartEfficiency.DataSource = table;
            ultraChartEfficiency.DataBind();
        }

        private void FormWirkungsgradBatterieWr_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }

        private void ShowHelp()
        {
            ConfigController controller = new ConfigController();

            controller.ShowHelp(HelpIDs.BatterieWRWirkungsgrad);
        }

        /// <summary>
        /// The designer sets DialogResult.OK on this button, and the caller's map is refilled
        /// before the form closes.
        /// </summary>
        private void buttonOk_Click(object sender, EventArgs e)
        {
            save(mModel);
            this.Close();
        }

        private void buttonHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }

        /// <summary>
        /// Clears the target and then refills it from the grid, dividing by 100 and applying
        /// Round(3), so the row (95, 97) is stored as 0.95 to 0.97. Add throws if a key is already
        /// present, but keys come only from loaded data because the load column cannot be edited.
        /// </summary>
        private void save(SortedDictionary<double, double> save)
        {
            save.Clear();

            foreach (var value in values)
            {
                save.Add((value.Value1 / 100).Round(3), (value.Value2 / 100).Round(3));
            }
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Writes the current grid into a new model and saves that model as the default; mModel is
        /// not changed.
        /// </summary>
        private void buttonSaveAsDefault_Click(object sender, EventArgs e)
        {
            BatterySystemModel temp = new BatterySystemModel();
            save(temp.EfficiencyPoints);

            QuareTix.PV.Main.Serialization.DefaultValuesWriter.SaveEfficiencyPointDefaults(temp);
        }

        /// <summary>
        /// Replaces the grid contents with the stored defaults; the caller's map changes only if OK
        /// is pressed afterwards.
        /// </summary>
        private void buttonLoadDefault_Click(object sender, EventArgs e)
        {
            BatterySystemModel temp = new BatterySystemModel();

            Serialization.Serializer.LoadBatteryEfficency(temp);

            loadData(temp.EfficiencyPoints);
        }

        /// <summary>
        /// Makes the load column read-only and turns off adding and deleting rows, so only
        /// efficiencies can change and the row count stays fixed.
        /// </summary>
        private void ultraGridValues_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            this.ultraGridValues.DisplayLayout.Bands[0].Columns[0].Layout.Override.RowSelectorAppearance.BackColor = ColorsPV.Instance.Selection;
            this.ultraGridValues.DisplayLayout.Bands[0].Columns[0].Layout.Override.SelectedCellAppearance.BackColor = ColorsPV.Instance.Selection;
            this.ultraGridValues.DisplayLayout.Bands[0].Columns[0].Layout.Override.SelectedRowAppearance.BackColor = ColorsPV.Instance.Selection;
            this.ultraGridValues.DisplayLayout.Bands[0].Columns[0].Layout.Override.RowEditTemplateUIType = RowEditTemplateUIType.Default;

            this.ultraGridValues.DisplayLayout.BorderStyle = UIElementBorderStyle.Solid;
            this.ultraGridValues.DisplayLayout.CaptionVisible = DefaultableBoolean.False;
            this.ultraGridValues.DisplayLayout.Override.AllowAddNew = AllowAddNew.No;
            this.ultraGridValues.DisplayLayout.Override.AllowDelete = DefaultableBoolean.False;
            this.ultraGridValues.DisplayLayout.Override.AllowUpdate = DefaultableBoolean.True;
            this.ultraGridValues.DisplayLayout.Override.BorderStyleCell = UIElementBorderStyle.None;
            this.ultraGridValues.DisplayLayout.Override.BorderStyleRow = UIElementBorderStyle.Dotted;
            this.ultraGridValues.DisplayLayout.Override.BorderStyleTemplateAddRow = UIElementBorderStyle.None;
            this.ultraGridValues.DisplayLayout.Override.HeaderStyle = HeaderStyle.WindowsVista;
            this.ultraGridValues.DisplayLayout.Bands[0].Columns[0].CellActivation = Activation.NoEdit;    
        }

        /// <summary>
        /// Redraws the chart after each edit; the finally block ensures EndUpdate runs even if the
        /// spline or the binding throws.
        /// </summary>
        private void ultraGridValues_AfterExitEditMode(object sender, EventArgs e)
        {
            ultraGridValues.BeginUpdate();
            try
            {
                updateChart();
            }
            finally
            {
                ultraGridValues.EndUpdate();
            }
        }

        /// <summary>
        /// Puts the cell back to its original value when the text is not a number or lies outside 0
        /// to 100. Input "105" is reverted; "abc" fails TryParse, leaves input at 0 and is also
        /// reverted.
        /// </summary>
        private void ultraGridValues_BeforeExitEditMode(object sender, BeforeExitEditModeEventArgs e)
        {
            ultraGridValues.BeginUpdate();

            UltraGridCell activeCell = ultraGridValues.ActiveCell;

            double input = 0;
            if (!double.TryParse(activeCell.Text, out input))
            {
                activeCell.Value = activeCell.OriginalValue;
            }

            if (input < 0)
                activeCell.Value = activeCell.OriginalValue;

            if (input > 100)
                activeCell.Value = activeCell.OriginalValue;

            ultraGridValues.EndUpdate();
        }

        /// <summary>
        /// Releases the designer components along with the form.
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
        /// Designer layout; initializeChart and ultraGridValues_InitializeLayout later override
        /// some of these settings, such as the X range maximum, the cell border style and the
        /// header style.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormWirkungsgradBatterieWr));
            Infragistics.UltraChart.Resources.Appearance.PaintElement paintElement1 = new Infragistics.UltraChart.Resources.Appearance.PaintElement();
            Infragistics.UltraChart.Resources.Appearance.GradientEffect gradientEffect1 = new Infragistics.UltraChart.Resources.Appearance.GradientEffect();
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
            this.tableLayoutPanelMain = new System.Windows.Forms.TableLayoutPanel();
            this.panelButtons = new System.Windows.Forms.Panel();
            this.buttonHelp = new System.Windows.Forms.Button();
            this.buttonSaveAsDefault = new System.Windows.Forms.Button();
            this.buttonLoadDefault = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOk = new System.Windows.Forms.Button();
            this.panelContent = new System.Windows.Forms.Panel();
            this.tableLayoutPanelContent = new System.Windows.Forms.TableLayoutPanel();
            this.ultraChartEfficiency = new Infragistics.Win.UltraWinChart.UltraChart();
            this.ultraGridValues = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.panelContent.SuspendLayout();
            this.tableLayoutPanelContent.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.ultraChartEfficiency)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridValues)).BeginInit();
            this.SuspendLayout();
            // 
            // tableLayoutPanelMain
            // 
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.panelContent, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // panelButtons
            // 
            this.tableLayoutPanelMain.SetColumnSpan(this.panelButtons, 3);
            this.panelButtons.Controls.Add(this.buttonHelp);
            this.panelButtons.Controls.Add(this.buttonSaveAsDefault);
            this.panelButtons.Controls.Add(this.buttonLoadDefault);
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Controls.Add(this.buttonOk);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // buttonHelp
            // 
            resources.ApplyResources(this.buttonHelp, "buttonHelp");
            this.buttonHelp.Image = Images.help;
            this.buttonHelp.Name = "buttonHelp";
            this.buttonHelp.UseVisualStyleBackColor = true;
            this.buttonHelp.Click += new System.EventHandler(this.buttonHelp_Click);
            // 
            // buttonSaveAsDefault
            // 
            resources.ApplyResources(this.buttonSaveAsDefault, "buttonSaveAsDefault");
            this.buttonSaveAsDefault.Name = "buttonSaveAsDefault";
            this.buttonSaveAsDefault.UseVisualStyleBackColor = true;
            this.buttonSaveAsDefault.Click += new System.EventHandler(this.buttonSaveAsDefault_Click);
            // 
            // buttonLoadDefault
            // 
            resources.ApplyResources(this.buttonLoadDefault, "buttonLoadDefault");
            this.buttonLoadDefault.Name = "buttonLoadDefault";
            this.buttonLoadDefault.UseVisualStyleBackColor = true;
            this.buttonLoadDefault.Click += new System.EventHandler(this.buttonLoadDefault_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // buttonOk
            // 
            resources.ApplyResources(this.buttonOk, "buttonOk");
            this.buttonOk.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.UseVisualStyleBackColor = true;
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            // 
            // panelContent
            // 
            this.panelContent.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(240)))), ((int)(((byte)(246)))), ((int)(((byte)(254)))));
            this.tableLayoutPanelMain.SetColumnSpan(this.panelContent, 3);
            this.panelContent.Controls.Add(this.tableLayoutPanelContent);
            resources.ApplyResources(this.panelContent, "panelContent");
            this.panelContent.Name = "panelContent";
            // 
            // tableLayoutPanelContent
            // 
            resources.ApplyResources(this.tableLayoutPanelContent, "tableLayoutPanelContent");
            this.tableLayoutPanelContent.Controls.Add(this.ultraChartEfficiency, 2, 1);
            this.tableLayoutPanelContent.Controls.Add(this.ultraGridValues, 1, 1);
            this.tableLayoutPanelContent.Name = "tableLayoutPanelContent";
            // 
            // ultraChartEfficiency
            // 
            this.ultraChartEfficiency.ChartType = Infragistics.UltraChart.Shared.Styles.ChartType.ColumnLineChart;
            this.ultraChartEfficiency.Axis.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            paintElement1.ElementType = Infragistics.UltraChart.Shared.Styles.PaintElementType.None;
            paintElement1.Fill = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(248)))), ((int)(((byte)(220)))));
            this.ultraChartEfficiency.Axis.PE = paintElement1;
            this.ultraChartEfficiency.Axis.X.Extent = 25;
            this.ultraChartEfficiency.Axis.X.Labels.Flip = true;
            this.ultraChartEfficiency.Axis.X.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.X.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Axis.X.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.X.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiency.Axis.X.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.X.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Custom;
            this.ultraChartEfficiency.Axis.X.Labels.OrientationAngle = 180;
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Custom;
            this.ultraChartEfficiency.Axis.X.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.X.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.X.LineThickness = 1;
            this.ultraChartEfficiency.Axis.X.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.X.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiency.Axis.X.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.X.MajorGridLines.Visible = true;
            this.ultraChartEfficiency.Axis.X.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.X.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiency.Axis.X.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.X.MinorGridLines.Visible = false;
            this.ultraChartEfficiency.Axis.X.RangeMax = 100D;
            this.ultraChartEfficiency.Axis.X.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.ultraChartEfficiency.Axis.X.Visible = true;
            this.ultraChartEfficiency.Axis.X2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.X2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiency.Axis.X2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiency.Axis.X2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiency.Axis.X2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.X2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Custom;
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Custom;
            this.ultraChartEfficiency.Axis.X2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.X2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.X2.Labels.Visible = false;
            this.ultraChartEfficiency.Axis.X2.LineThickness = 1;
            this.ultraChartEfficiency.Axis.X2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.X2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiency.Axis.X2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.X2.MajorGridLines.Visible = true;
            this.ultraChartEfficiency.Axis.X2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.X2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiency.Axis.X2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.X2.MinorGridLines.Visible = false;
            this.ultraChartEfficiency.Axis.X2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiency.Axis.X2.Visible = false;
            this.ultraChartEfficiency.Axis.Y.Extent = 23;
            this.ultraChartEfficiency.Axis.Y.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Y.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Axis.Y.Labels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiency.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:00.##>";
            this.ultraChartEfficiency.Axis.Y.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Y.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Far;
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Y.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Y.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Y.LineThickness = 1;
            this.ultraChartEfficiency.Axis.Y.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Y.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiency.Axis.Y.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Y.MajorGridLines.Visible = true;
            this.ultraChartEfficiency.Axis.Y.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Y.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiency.Axis.Y.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Y.MinorGridLines.Visible = false;
            this.ultraChartEfficiency.Axis.Y.RangeMax = 100D;
            this.ultraChartEfficiency.Axis.Y.RangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType.Custom;
            this.ultraChartEfficiency.Axis.Y.TickmarkInterval = 10D;
            this.ultraChartEfficiency.Axis.Y.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiency.Axis.Y.Visible = true;
            this.ultraChartEfficiency.Axis.Y2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Y2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiency.Axis.Y2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.Y2.Labels.ItemFormatString = "<DATA_VALUE:00.##>";
            this.ultraChartEfficiency.Axis.Y2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Y2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.FormatString = "";
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Y2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Y2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Y2.Labels.Visible = false;
            this.ultraChartEfficiency.Axis.Y2.LineThickness = 1;
            this.ultraChartEfficiency.Axis.Y2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Y2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiency.Axis.Y2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Y2.MajorGridLines.Visible = true;
            this.ultraChartEfficiency.Axis.Y2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Y2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiency.Axis.Y2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Y2.MinorGridLines.Visible = false;
            this.ultraChartEfficiency.Axis.Y2.TickmarkInterval = 20D;
            this.ultraChartEfficiency.Axis.Y2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiency.Axis.Y2.Visible = false;
            this.ultraChartEfficiency.Axis.Z.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Z.Labels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Axis.Z.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.Z.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiency.Axis.Z.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Z.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Z.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Z.Labels.SeriesLabels.FontColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Axis.Z.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.Z.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Z.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Z.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Z.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Z.Labels.Visible = false;
            this.ultraChartEfficiency.Axis.Z.LineThickness = 1;
            this.ultraChartEfficiency.Axis.Z.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Z.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiency.Axis.Z.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Z.MajorGridLines.Visible = true;
            this.ultraChartEfficiency.Axis.Z.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Z.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiency.Axis.Z.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Z.MinorGridLines.Visible = false;
            this.ultraChartEfficiency.Axis.Z.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiency.Axis.Z.Visible = false;
            this.ultraChartEfficiency.Axis.Z2.Labels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Z2.Labels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiency.Axis.Z2.Labels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.Z2.Labels.ItemFormatString = "<ITEM_LABEL>";
            this.ultraChartEfficiency.Axis.Z2.Labels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Z2.Labels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Z2.Labels.SeriesLabels.Font = new System.Drawing.Font("Verdana", 7F);
            this.ultraChartEfficiency.Axis.Z2.Labels.SeriesLabels.FontColor = System.Drawing.Color.Gray;
            this.ultraChartEfficiency.Axis.Z2.Labels.SeriesLabels.HorizontalAlign = System.Drawing.StringAlignment.Near;
            this.ultraChartEfficiency.Axis.Z2.Labels.SeriesLabels.Layout.Behavior = Infragistics.UltraChart.Shared.Styles.AxisLabelLayoutBehaviors.Auto;
            this.ultraChartEfficiency.Axis.Z2.Labels.SeriesLabels.Orientation = Infragistics.UltraChart.Shared.Styles.TextOrientation.Horizontal;
            this.ultraChartEfficiency.Axis.Z2.Labels.SeriesLabels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Z2.Labels.VerticalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.Axis.Z2.Labels.Visible = false;
            this.ultraChartEfficiency.Axis.Z2.LineThickness = 1;
            this.ultraChartEfficiency.Axis.Z2.MajorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Z2.MajorGridLines.Color = System.Drawing.Color.Gainsboro;
            this.ultraChartEfficiency.Axis.Z2.MajorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Z2.MajorGridLines.Visible = true;
            this.ultraChartEfficiency.Axis.Z2.MinorGridLines.AlphaLevel = ((byte)(255));
            this.ultraChartEfficiency.Axis.Z2.MinorGridLines.Color = System.Drawing.Color.LightGray;
            this.ultraChartEfficiency.Axis.Z2.MinorGridLines.DrawStyle = Infragistics.UltraChart.Shared.Styles.LineDrawStyle.Dot;
            this.ultraChartEfficiency.Axis.Z2.MinorGridLines.Visible = false;
            this.ultraChartEfficiency.Axis.Z2.TickmarkStyle = Infragistics.UltraChart.Shared.Styles.AxisTickStyle.Smart;
            this.ultraChartEfficiency.Axis.Z2.Visible = false;
            resources.ApplyResources(this.ultraChartEfficiency, "ultraChartEfficiency");
            this.ultraChartEfficiency.Border.Color = System.Drawing.Color.Transparent;
            this.ultraChartEfficiency.ColorModel.AlphaLevel = ((byte)(150));
            this.ultraChartEfficiency.ColorModel.ColorBegin = System.Drawing.Color.Pink;
            this.ultraChartEfficiency.ColorModel.ColorEnd = System.Drawing.Color.DarkRed;
            this.ultraChartEfficiency.ColorModel.ModelStyle = Infragistics.UltraChart.Shared.Styles.ColorModels.CustomLinear;
            this.ultraChartEfficiency.Effects.Effects.Add(gradientEffect1);
            this.ultraChartEfficiency.Name = "ultraChartEfficiency";
            this.ultraChartEfficiency.TitleBottom.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.TitleBottom.Text = resources.GetString("ultraChartEfficiency.TitleBottom.Text");
            this.ultraChartEfficiency.TitleLeft.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.TitleLeft.Text = resources.GetString("ultraChartEfficiency.TitleLeft.Text");
            this.ultraChartEfficiency.TitleLeft.Visible = true;
            this.ultraChartEfficiency.TitleTop.HorizontalAlign = System.Drawing.StringAlignment.Center;
            this.ultraChartEfficiency.TitleTop.Text = resources.GetString("ultraChartEfficiency.TitleTop.Text");
            this.ultraChartEfficiency.TitleTop.Visible = false;
            this.ultraChartEfficiency.Tooltips.HighlightFillColor = System.Drawing.Color.DimGray;
            this.ultraChartEfficiency.Tooltips.HighlightOutlineColor = System.Drawing.Color.DarkGray;
            // 
            // ultraGridValues
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            resources.ApplyResources(appearance1, "appearance1");
            appearance1.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Appearance = appearance1;
            this.ultraGridValues.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns;
            this.ultraGridValues.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.ultraGridValues.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridValues.DisplayLayout.EmptyRowSettings.Style = Infragistics.Win.UltraWinGrid.EmptyRowStyle.ExtendFirstCell;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            resources.ApplyResources(appearance2, "appearance2");
            appearance2.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            resources.ApplyResources(appearance3, "appearance3");
            appearance3.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.ultraGridValues.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            resources.ApplyResources(appearance4, "appearance4");
            appearance4.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            this.ultraGridValues.DisplayLayout.MaxColScrollRegions = 1;
            this.ultraGridValues.DisplayLayout.MaxRowScrollRegions = 1;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            resources.ApplyResources(appearance5, "appearance5");
            appearance5.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            resources.ApplyResources(appearance6, "appearance6");
            appearance6.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.ultraGridValues.DisplayLayout.Override.AllowAddNew = Infragistics.Win.UltraWinGrid.AllowAddNew.No;
            this.ultraGridValues.DisplayLayout.Override.AllowColMoving = Infragistics.Win.UltraWinGrid.AllowColMoving.NotAllowed;
            this.ultraGridValues.DisplayLayout.Override.AllowColSizing = Infragistics.Win.UltraWinGrid.AllowColSizing.None;
            this.ultraGridValues.DisplayLayout.Override.AllowColSwapping = Infragistics.Win.UltraWinGrid.AllowColSwapping.NotAllowed;
            this.ultraGridValues.DisplayLayout.Override.AllowDelete = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridValues.DisplayLayout.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridValues.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.ultraGridValues.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            resources.ApplyResources(appearance7, "appearance7");
            appearance7.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            resources.ApplyResources(appearance8, "appearance8");
            appearance8.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.CellAppearance = appearance8;
            this.ultraGridValues.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText;
            this.ultraGridValues.DisplayLayout.Override.CellPadding = 0;
            this.ultraGridValues.DisplayLayout.Override.FixedRowIndicator = Infragistics.Win.UltraWinGrid.FixedRowIndicator.None;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            resources.ApplyResources(appearance9, "appearance9");
            appearance9.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.ultraGridValues.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti;
            this.ultraGridValues.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            this.ultraGridValues.DisplayLayout.Override.MergedCellStyle = Infragistics.Win.UltraWinGrid.MergedCellStyle.OnlyWhenSorted;
            appearance11.BackColor = System.Drawing.SystemColors.Window;
            appearance11.BorderColor = System.Drawing.Color.Silver;
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            resources.ApplyResources(appearance11, "appearance11");
            appearance11.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.RowAppearance = appearance11;
            this.ultraGridValues.DisplayLayout.Override.RowFilterAction = Infragistics.Win.UltraWinGrid.RowFilterAction.HideFilteredOutRows;
            this.ultraGridValues.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.False;
            this.ultraGridValues.DisplayLayout.Override.RowSizing = Infragistics.Win.UltraWinGrid.RowSizing.Fixed;
            this.ultraGridValues.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.Single;
            this.ultraGridValues.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.Single;
            appearance12.BackColor = System.Drawing.SystemColors.ControlLight;
            resources.ApplyResources(appearance12.FontData, "appearance12.FontData");
            resources.ApplyResources(appearance12, "appearance12");
            appearance12.ForceApplyResources = "FontData|";
            this.ultraGridValues.DisplayLayout.Override.TemplateAddRowAppearance = appearance12;
            this.ultraGridValues.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill;
            this.ultraGridValues.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate;
            resources.ApplyResources(this.ultraGridValues, "ultraGridValues");
            this.ultraGridValues.Name = "ultraGridValues";
            this.ultraGridValues.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.ultraGridValues_InitializeLayout);
            this.ultraGridValues.AfterExitEditMode += new System.EventHandler(this.ultraGridValues_AfterExitEditMode);
            this.ultraGridValues.BeforeExitEditMode += new Infragistics.Win.UltraWinGrid.BeforeExitEditModeEventHandler(this.ultraGridValues_BeforeExitEditMode);
            // 
            // FormWirkungsgradBatterieWr
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormWirkungsgradBatterieWr";
            this.ShowIcon = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.FormWirkungsgradBatterieWr_HelpRequested);
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.panelContent.ResumeLayout(false);
            this.tableLayoutPanelContent.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.ultraChartEfficiency)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.ultraGridValues)).EndInit();
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Null unless the designer adds components, which is why Dispose checks it.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelMain;
        private System.Windows.Forms.Panel panelButtons;
        private System.Windows.Forms.Button buttonSaveAsDefault;
        private System.Windows.Forms.Button buttonLoadDefault;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOk;
        private System.Windows.Forms.Panel panelContent;
        private System.Windows.Forms.Button buttonHelp;
        private System.Windows.Forms.TableLayoutPanel tableLayoutPanelContent;
        private Infragistics.Win.UltraWinGrid.UltraGrid ultraGridValues;
        private Infragistics.Win.UltraWinChart.UltraChart ultraChartEfficiency;
    }
}
