/*
 * Sets up chart controls for display: SetDiagramm fills an Infragistics UltraChart from a
 * Diagramm, and the two Series-based methods build stacked-column series on a Windows Forms Chart,
 * one value per data cell. The chart is bound before SetLegend runs, because SetLegend sets the
 * row labels and reads the row count of the bound data to choose the legend's side, size and
 * line-wrap length. That wrap length is handed to a LabelRenderer. Both Windows Forms chart
 * methods end with ConfigureLabels, which gives axes and legend one font and text colour; these
 * charts need at least one chart area and one legend.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms.DataVisualization.Charting;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.Win.UltraWinChart;
using AxisRangeType = Infragistics.UltraChart.Shared.Styles.AxisRangeType;
using TextOrientation = Infragistics.UltraChart.Shared.Styles.TextOrientation;
using BarChart = Infragistics.UltraChart.Resources.Appearance.BarChart;
using ColumnChart = Infragistics.UltraChart.Resources.Appearance.ColumnChart;
using ColumnChart3DAppearance = Infragistics.UltraChart.Resources.Appearance.ColumnChart3DAppearance;

namespace QuareTix.PV.Main.GUI
{
    public class ChartConfig
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetDiagramm(Diagramm diagramm, UltraChart chart)
        {
            // The chart stays hidden while its titles, data, fonts, legend and palette change and
            // is shown again only at the end.
            chart.Visible = false;
            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControl(chart);
           
            chart.TitleBottom.Text = diagramm.BeschriftungXAchse;
            chart.TitleBottom.Extent = chart.TitleBottom.Extent;
            chart.TitleBottom.Margins.Top = 1;
            chart.TitleLeft.Text = diagramm.BeschriftungYAchse;
            chart.TitleTop.Text = diagramm.Titel;
           
            chart.ColumnChart.ColumnSpacing = diagramm.ColumnSpacing;
            chart.DataSource = diagramm.Data;
            chart.ChartType = diagramm.ChartType;
            chart.Data.ZeroAligned = true;
            chart.Axis.Y.Labels.ItemFormatString = "<DATA_VALUE:##.#>";
            chart.Axis.Y.RangeType = AxisRangeType.Automatic;

            chart.Axis.X.Labels.Orientation = TextOrientation.Horizontal;
            // Axis label fonts move by one point around the chart font: more than 28 columns
            // shrinks both, 28 or fewer grows them back. Each branch fires only while both fonts
            // sit on the same side of the chart font size, so with axis fonts that start at the
            // chart font, repeated calls move them by at most one point.
            if (diagramm.Data.Columns.Count > 28 && chart.Axis.X.Labels.Font.Size >= chart.Font.Size &&
                chart.Axis.Y.Labels.Font.Size >= chart.Font.Size)
            {
                chart.Axis.X.Labels.Font = new Font(chart.Axis.X.Labels.Font.Name, chart.Axis.X.Labels.Font.Size - 1);
                // The Y font is built from its own current size, so with X and Y at 8 both become 7.
                chart.Axis.Y.Labels.Font = new Font(chart.Axis.Y.Labels.Font.Name, chart.Axis.Y.Labels.Font.Size - 1);
            }
            else if (diagramm.Data.Columns.Count <= 28 && chart.Axis.X.Labels.Font.Size < chart.Font.Size &&
                     chart.Axis.Y.Labels.Font.Size < chart.Font.Size)
            {
                chart.Axis.X.Labels.Font = new Font(chart.Axis.X.Labels.Font.Name, chart.Axis.X.Labels.Font.Size + 1);
                // This reads the Y font's own size, so with X and Y at 7 both become 8.
                chart.Axis.Y.Labels.Font = new Font(chart.Axis.Y.Labels.Font.Name, chart.Axis.Y.Labels.Font.Size + 1);
            }

           
            // Binding comes before SetLegend, which sets row labels on the bound data and decides
            // legend placement from Data.Rows.Count.
            chart.DataBind();
            
            chart.Legend.MoreIndicatorText = Properties.Resources.RS_NichtGenugPlatz;
            SetLegend(chart, diagramm);
            // Area charts take the shared palette; every other chart type uses this fixed list of
            // 13 colours.
            chart.ColorModel.CustomPalette = diagramm.ChartType == ChartType.AreaChart ? ColorsPV.Instance.CustomChartPalette :
                 new[]
                 {
                Color.FromArgb( 91,155,213),
                Color.FromArgb(237,125,49),
                Color.FromArgb(165,165,165),
                Color.FromArgb(255,192,0),
                Color.FromArgb(112,173,71),
                Color.Black, Color.DarkGray, Color.DeepPink, Color.Purple, Color.MediumPurple, Color.Orange,
                Color.CadetBlue, Color.Chocolate,
                 };
            chart.Visible = true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetDiagrammÜberblickBars(Diagramm diagramm, Chart chart)
        {
            chart.Visible = false;
            // Colours are picked by data-row index, not by how many series were added, so a
            // skipped row still uses up its slot and the other rows keep their colours.
            Color[] colors = new[]
                             {
                Color.FromArgb( 91,155,213),
                Color.FromArgb(255,200,0),
                Color.FromArgb(165,165,165),
                Color.FromArgb( 91,155,213),
                Color.FromArgb(112,173,71),
                Color.FromArgb(237,125,49),
                Color.FromArgb(120,120,120),
                Color.DeepPink, Color.Purple, Color.MediumPurple, Color.Orange,
                Color.CadetBlue, Color.Chocolate
            };
            // Clearing first lets the method run again on the same chart without old series
            // staying behind.
            chart.Series.Clear();
            foreach (DataRow row in diagramm.Data.Rows)
            {
                // Legende is indexed in step with the rows, so it needs at least one entry per
                // data row.
                string seriesName = diagramm.Legende[diagramm.Data.Rows.IndexOf(row)];
                // && binds tighter than ||: the maximum-PV row is always left out, while the
                // generator row is dropped only when the system has no backup generator.
                if (seriesName.Equals(Properties.Resources.RS_MaximalePVEnergie) ||
                    seriesName.Equals(Properties.Resources.RS_ZusatzgeneratorEnergie) &&
                    !ModelClass.Instance.SystemData.HasBackUpGenerator)
                    continue;
                var series = new Series(seriesName);
                // Only usable PV, delivered and generator energy stay positive; every other row is
                // multiplied by -1 so its stack grows below zero, e.g. 3.4 is plotted at -3.4
                // while its tooltip still shows 3.4.
                var factor = 1;
                if (!seriesName.Equals(Properties.Resources.RS_NutzbarePVEnergie) &&
                    !seriesName.Equals(Properties.Resources.RS_AbgegebeneEnergie) &&
                    !seriesName.Equals(Properties.Resources.RS_ZusatzgeneratorEnergie))
                    factor = -1;

                // The renames follow the sign check, which compares the original seriesName, so a
                // changed display name does not change the sign.
                if (seriesName.Equals(Properties.Resources.RS_AbgegebeneEnergie))
                    series.Name = Properties.Resources.RS_Verbrauchsdeckung_Batteriesystem;
                if (seriesName.Equals(Properties.Resources.RS_AufgenommeneEnergie))
                    series.Name = Properties.Resources.RS_Batterieaufladung;
                int i = 0;
                foreach (var value in row.ItemArray)
                {
                    var datapoint = new DataPoint();
                    // Cells are matched to columns by position, and the column name becomes the
                    // point's X category.
                    var s = diagramm.Data.Columns[i].ColumnName;
                    var valueDouble = value.ToDouble();

                    datapoint.SetValueXY(s, factor * valueDouble);
                    datapoint.ToolTip = $"{series.Name}:{Environment.NewLine}{valueDouble.Round(1)}";
                    series.Points.Add(datapoint);
                    i++;
                }
                series.ChartType = SeriesChartType.StackedColumn;
                series.BorderWidth = 2;
                series.MarkerStyle = MarkerStyle.Square;
                series.MarkerSize = 5;
                series.Color = colors[diagramm.Data.Rows.IndexOf(row)];
                chart.Series.Add(series);
            }
            chart.ChartAreas[0].AxisX.Title = diagramm.BeschriftungXAchse;
            chart.ChartAreas[0].AxisY.Title = diagramm.BeschriftungYAchse;
            chart.ChartAreas[0].AxisX.MajorGrid.Interval = 1;
            chart.ChartAreas[0].AxisX.MajorGrid.LineColor = Color.LightGray;
            chart.ChartAreas[0].AxisY.MajorGrid.LineColor = Color.LightGray;
            chart.ChartAreas[0].AxisX.LabelStyle.Interval = 1;
            chart.ChartAreas[0].RecalculateAxesScale();
            var labelFont = new Font(GuiConfig.Instance.AlsavexFont.Name, 10);
            var labelColor = SystemColors.ControlDarkDark;
            ConfigureLabels(chart, labelFont, labelColor);
            chart.Visible = true;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetDiagrammVerbraucher(DataTable daten, string[] namen, Chart chart, Color[] colors)
        {
            chart.Series.Clear();
            List<Series> list = new List<Series>();
            foreach (DataRow row in daten.Rows)
            {
                // namen and colors are read by row index, so each needs at least one entry per
                // data row.
                var series = new Series(namen[daten.Rows.IndexOf(row)]);
                var i = 0;
                foreach (var value in row.ItemArray)
                {
                    var datapoint = new DataPoint();
                    var s = daten.Columns[i].ColumnName;
                    var valueDouble = value.ToDouble();

                    datapoint.SetValueXY(s, valueDouble);
                    datapoint.ToolTip = $"{series.Name}:{Environment.NewLine}{valueDouble.Round(1)}";
                    series.Points.Add(datapoint);
                    i++;
                }
                series.ChartType = SeriesChartType.StackedColumn;
                series.BorderWidth = 2;
                series.MarkerStyle = MarkerStyle.Square;
                series.MarkerSize = 5;
                series.Color = colors[daten.Rows.IndexOf(row)];
                list.Add(series);
            }
            // Series are added in reverse row order, so the last data row comes first in the
            // chart's series collection.
            for (int i = list.Count - 1; i >= 0; --i)
            chart.Series.Add(list[i]);
            chart.ChartAreas[0].AxisY.Title = Properties.Resources.RS_Energie;
            chart.ChartAreas[0].AxisX.MajorGrid.Interval = 1;
            chart.ChartAreas[0].AxisX.MajorGrid.LineColor = Color.LightGray;
            chart.ChartAreas[0].AxisY.MajorGrid.LineColor = Color.LightGray;
            chart.ChartAreas[0].AxisX.LabelStyle.Interval = 1;
            var labelFont = new Font(GuiConfig.Instance.AlsavexFont.Name, 10);
            var labelColor = SystemColors.ControlDarkDark;
            ConfigureLabels(chart, labelFont, labelColor);
            // Unlike the other two methods, this one leaves the chart's Visible state untouched.
            chart.ChartAreas[0].RecalculateAxesScale();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void SetLegend(UltraChart chart, Diagramm diagramm)
        {
            // Without a Legende list the legend is hidden and nothing else below runs.
            chart.Legend.Visible = diagramm.Legende != null;
            if (diagramm.Legende != null)
            {
                int formWidth = chart.Width;
                int formHeight = chart.Height;

                int middleTextLimit;
                int height;
                int span;
                // The height checks must stay in descending order, since each smaller-height test
                // overwrites the span set before it; e.g. width 700 and height 500 give a wrap
                // length of 40 and a span of 12, as 500 is below 635 but not below 440.
                if (formWidth >= 835)
                {
                    middleTextLimit = 50;
                    span = 6;
                    if (formHeight < 625) span = 8;
                    if (formHeight < 490) span = 10;
                    if (formHeight < 405) span = 15;
                }
                else if (formWidth >= 640)
                {
                    middleTextLimit = 40;
                    span = 8;
                    if (formHeight < 635) span = 12;
                    if (formHeight < 440) span = 17;
                }
                else if (formWidth >= 561)
                {
                    middleTextLimit = 30;
                    span = 12;
                    if (formHeight < 530) span = 15;
                }
                else
                {
                    middleTextLimit = 22;
                    span = 15;
                    if (formHeight < 590) span = 20;
                    if (formHeight < 440) span = 25;
                }

                int heightSign;
                int span2;
                // This second table serves the right-hand legend used for four or more rows: a
                // wrap length and a span percentage.
                if (formWidth > 940)
                {
                    height = 25;
                    span2 = 15;
                }
                else if (formWidth > 840)
                {
                    height = 30;
                    span2 = 20;
                }
                else if (formWidth > 685)
                {
                    height = 30;
                    span2 = 25;
                }
                else
                {
                    height = 25;
                    span2 = 25;
                }

                // In the example above, three rows give a bottom legend at 12 percent with labels
                // wrapped at 40 characters, and four rows give a right legend at 25 percent
                // wrapped at 30, since width 700 is above 685.
                bool auf3seitenVerteilen = diagramm.Data.Rows.Count < 4;

                if (auf3seitenVerteilen)
                {
                    chart.Legend.Location = LegendLocation.Bottom;
                    heightSign = middleTextLimit;
                    chart.Legend.SpanPercentage = span;
                }
                else
                {
                    chart.Legend.Location = LegendLocation.Right;
                    heightSign = height;
                    chart.Legend.SpanPercentage = span2;
                }

                chart.Legend.Font = new Font(GuiConfig.Instance.AlsavexFont.Name, 7);
                chart.Legend.Margins.Bottom = 0;
                // The chosen wrap length goes to a LabelRenderer, which breaks each legend text
                // into bulleted lines of at most that many characters.
                var labelHash = new System.Collections.Hashtable
                {
                    {"LabelData", new LabelRenderer(heightSign)}
                };
                chart.LabelHash = labelHash;
                chart.Legend.FormatString = "<LABEL_RENDERER>";

                // Legende entries become the row labels, so their order must match the data rows.
                chart.Data.SetRowLabels(diagramm.Legende.ToArray());
                var lineAppearance = new LineAppearance(chart);
                lineAppearance.IconAppearance.IconSize = SymbolIconSize.Medium;
            }
        }

        /// <summary>
        /// Applies one font to both axes' labels and titles, and defaultBackcolor is used only for
        /// text colours. The legend font is 80 percent of the given size, so the 10-point font both
        /// callers pass gives 8 points.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ConfigureLabels(Chart chart, Font defaultFont, Color defaultBackcolor)
        {
            chart.ChartAreas[0].AxisX.LabelStyle.Font = defaultFont;
            chart.ChartAreas[0].AxisY.LabelStyle.Font = defaultFont;
            chart.ChartAreas[0].AxisX.TitleFont = defaultFont;
            chart.ChartAreas[0].AxisY.TitleFont = defaultFont;
            chart.Legends[0].Font = new Font(defaultFont.Name, defaultFont.Size * 0.8f);
            chart.ChartAreas[0].AxisX.LabelStyle.ForeColor = defaultBackcolor;
            chart.ChartAreas[0].AxisY.LabelStyle.ForeColor = defaultBackcolor;
            chart.ChartAreas[0].AxisX.TitleForeColor = defaultBackcolor;
            chart.ChartAreas[0].AxisY.TitleForeColor = defaultBackcolor;
            chart.Legends[0].TitleForeColor = defaultBackcolor;
            chart.Legends[0].ForeColor = defaultBackcolor;
        }
    }
}
