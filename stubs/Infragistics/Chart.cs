// Replacement written for QuareTix PV: the Infragistics.Win.UltraWinChart chart control. It is a
// System.Windows.Forms.DataVisualization chart that turns the settings objects of ChartModel.cs
// and the bound DataTable into chart areas, series, titles and legend. Own code, written from
// the project's callers.
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Styles;
using DvLegend = System.Windows.Forms.DataVisualization.Charting.Legend;
using DvSeries = System.Windows.Forms.DataVisualization.Charting.Series;
using DvTitle = System.Windows.Forms.DataVisualization.Charting.Title;
using TextOrientation = Infragistics.UltraChart.Shared.Styles.TextOrientation;

namespace Infragistics.Win.UltraWinChart
{
    /// <summary>Draws the bound table: each data row is a series, each numeric column a point
    /// (SwapRowsAndColumns turns this round); scatter-line charts draw X/Y columns.</summary>
    public class UltraChart : Chart
    {
        private ChartType chartType = ChartType.ColumnChart;
        private bool dirty = true;
        private bool rebuildQueued;

        public UltraChart()
        {
            Forward(Axis);
            Forward(ColorModel);
            Forward(ColumnChart);
            Forward(Data);
            Forward(Legend);
            Forward(ScatterLineChart);
            Forward(TitleBottom);
            Forward(TitleLeft);
            Forward(TitleTop);
            TitleLeft.Visible = TitleBottom.Visible = false;
            Size = new Size(400, 300);
        }

        public AxisAppearance Axis { get; } = new AxisAppearance();
        public BorderAppearance Border { get; } = new BorderAppearance();
        public ColorAppearance ColorModel { get; } = new ColorAppearance();
        public ColumnChartAppearance ColumnChart { get; } = new ColumnChartAppearance();
        public CompositeChartAppearance CompositeChart { get; } = new CompositeChartAppearance();
        public DataAppearance Data { get; } = new DataAppearance();
        public EffectsAppearance Effects { get; } = new EffectsAppearance();
        public LegendAppearance Legend { get; } = new LegendAppearance();
        public ScatterLineAppearance ScatterLineChart { get; } = new ScatterLineAppearance();
        public TitleAppearance TitleBottom { get; } = new TitleAppearance();
        public TitleAppearance TitleLeft { get; } = new TitleAppearance();
        public TitleAppearance TitleTop { get; } = new TitleAppearance();
        public WinTooltipAppearance Tooltips { get; } = new WinTooltipAppearance();

        /// <summary>Label renderers (IRenderLabel) by the key used in format strings.</summary>
        public Hashtable LabelHash { get; set; }

        public ChartType ChartType
        {
            get => chartType;
            set { chartType = value; Changed(); }
        }

        public new object DataSource
        {
            get => Data.DataSource;
            set => Data.DataSource = value;
        }

        public new void DataBind() => Data.DataBind();

        /// <summary>Puts a picture of the chart on the clipboard.</summary>
        public void CopyToClipboard()
        {
            RebuildNow();
            using (var stream = new MemoryStream())
            {
                SaveImage(stream, ChartImageFormat.Png);
                stream.Position = 0;
                using (var image = Image.FromStream(stream))
                    Clipboard.SetImage(new Bitmap(image));
            }
        }

        private void Forward(ChartSettings settings) => settings.Changed += (s, e) => Changed();

        private void Changed()
        {
            dirty = true;
            if (IsHandleCreated && !rebuildQueued && !IsDisposed)
            {
                rebuildQueued = true;
                BeginInvoke((MethodInvoker)RebuildNow);
            }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            RebuildNow();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (dirty)
                RebuildNow();
            base.OnPaint(e);
        }

        private void RebuildNow()
        {
            rebuildQueued = false;
            if (!dirty || IsDisposed)
                return;
            dirty = false;
            // Items are removed one by one: the collections' Clear fails under Mono.
            while (Series.Count > 0)
                Series.RemoveAt(Series.Count - 1);
            while (Titles.Count > 0)
                Titles.RemoveAt(Titles.Count - 1);
            BorderlineColor = Border.Color;
            BorderlineWidth = Math.Max(0, Border.Thickness);
            BorderlineDashStyle = Border.Thickness > 0 ? ChartDashStyle.Solid : ChartDashStyle.NotSet;

            // The area and legend are kept and reset (clearing the collections fails under Mono).
            if (ChartAreas.Count == 0)
                ChartAreas.Add(new ChartArea("Default"));
            var area = ChartAreas[0];
            area.AxisX.Minimum = area.AxisX.Maximum = area.AxisY.Minimum = area.AxisY.Maximum = double.NaN;
            area.AxisX.Interval = area.AxisY.Interval = 0;
            if (!Axis.BackColor.IsEmpty)
                area.BackColor = Axis.BackColor;
            ApplyAxis(area.AxisX, Axis.X, false);
            ApplyAxis(area.AxisY, Axis.Y, true);
            area.AxisY.IsStartedFromZero = Data.ZeroAligned || chartType == ChartType.ColumnChart;

            AddTitle(TitleTop, Docking.Top, TextOrientation.Horizontal);
            AddTitle(TitleLeft, Docking.Left, TextOrientation.VerticalLeftFacing);
            AddTitle(TitleBottom, Docking.Bottom, TextOrientation.Horizontal);

            if (Legends.Count == 0)
                Legends.Add(new DvLegend("Default"));
            var legend = Legends[0];
            legend.Enabled = Legend.Visible;
            legend.Docking = Legend.Location == LegendLocation.Bottom ? Docking.Bottom : Legend.Location == LegendLocation.Top ? Docking.Top
                : Legend.Location == LegendLocation.Left ? Docking.Left : Docking.Right;
            legend.BackColor = Legend.BackgroundColor;
            legend.BorderColor = Legend.BorderColor;
            legend.BorderWidth = Legend.BorderThickness;
            legend.MaximumAutoSize = Math.Max(5, Math.Min(100, Legend.SpanPercentage * 2));
            if (Legend.Font != null)
                legend.Font = Legend.Font;

            if (chartType == ChartType.ScatterLineChart || chartType == ChartType.ScatterChart)
                AddScatterSeries();
            else
                AddTableSeries();

            for (int i = 0; i < Series.Count; i++)
            {
                if (Series[i].Color.IsEmpty)
                    Series[i].Color = ColorModel.ColorOf(i, Series.Count);
            }
        }

        private void AddTitle(TitleAppearance t, Docking docking, TextOrientation orientation)
        {
            if (!t.Visible || string.IsNullOrEmpty(t.Text))
                return;
            var title = new DvTitle(t.Text)
            {
                Docking = docking,
                ForeColor = t.FontColor,
                Alignment = t.HorizontalAlign == StringAlignment.Near ? ContentAlignment.MiddleLeft
                    : t.HorizontalAlign == StringAlignment.Far ? ContentAlignment.MiddleRight : ContentAlignment.MiddleCenter,
                TextOrientation = orientation == TextOrientation.VerticalLeftFacing
                    ? System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
                    : System.Windows.Forms.DataVisualization.Charting.TextOrientation.Horizontal,
            };
            if (t.Font != null)
                title.Font = t.Font;
            Titles.Add(title);
        }

        private static void ApplyAxis(System.Windows.Forms.DataVisualization.Charting.Axis axis, AxisItem item, bool valueAxis)
        {
            axis.Enabled = item.Visible ? AxisEnabled.True : AxisEnabled.False;
            axis.LineColor = item.LineColor;
            axis.LineWidth = Math.Max(0, item.LineThickness);
            axis.MajorGrid.Enabled = item.MajorGridLines.Visible;
            axis.MajorGrid.LineColor = Color.FromArgb(item.MajorGridLines.AlphaLevel, item.MajorGridLines.Color);
            axis.MajorGrid.LineDashStyle = item.MajorGridLines.DrawStyle == LineDrawStyle.Dot ? ChartDashStyle.Dot
                : item.MajorGridLines.DrawStyle == LineDrawStyle.Dash ? ChartDashStyle.Dash : ChartDashStyle.Solid;
            axis.MinorGrid.Enabled = item.MinorGridLines.Visible;
            axis.MinorGrid.LineColor = item.MinorGridLines.Color;
            axis.IsLogarithmic = item.NumericAxisType == NumericAxisType.Logarithmic;
            axis.LabelStyle.Enabled = item.Labels.Visible;
            axis.LabelStyle.Font = item.Labels.Font;
            axis.LabelStyle.ForeColor = item.Labels.FontColor;
            axis.LabelStyle.Angle = item.Labels.Orientation == TextOrientation.Vertical ? -90
                : item.Labels.Orientation == TextOrientation.VerticalLeftFacing ? 90
                : item.Labels.Orientation == TextOrientation.Custom ? -item.Labels.OrientationAngle : 0;
            var format = Regex.Match(item.Labels.ItemFormatString ?? string.Empty, "<DATA_VALUE:([^>]*)>");
            if (valueAxis && format.Success)
                axis.LabelStyle.Format = format.Groups[1].Value;
            if (item.RangeType == AxisRangeType.Custom && item.RangeMax > item.RangeMin)
            {
                axis.Minimum = item.RangeMin;
                axis.Maximum = item.RangeMax;
                if (item.TickmarkInterval > 0)
                    axis.Interval = item.TickmarkInterval;
            }
            else if (!valueAxis)
                axis.Interval = 1;
        }

        private static bool IsNumeric(Type t)
        {
            t = Nullable.GetUnderlyingType(t) ?? t;
            return t == typeof(double) || t == typeof(float) || t == typeof(decimal) || t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(byte);
        }

        private static double ToDouble(object v)
        {
            if (v == null || v is DBNull)
                return double.NaN;
            try { return Convert.ToDouble(v, System.Globalization.CultureInfo.InvariantCulture); }
            catch (Exception) { return double.NaN; }
        }

        private SeriesChartType SeriesType(int seriesIndex)
        {
            switch (chartType)
            {
                case ChartType.LineChart: return SeriesChartType.Line;
                case ChartType.AreaChart: return SeriesChartType.Area;
                case ChartType.BarChart: return SeriesChartType.Bar;
                case ChartType.StackColumnChart: return SeriesChartType.StackedColumn;
                case ChartType.PieChart: return SeriesChartType.Pie;
                case ChartType.ColumnLineChart: return seriesIndex == 0 ? SeriesChartType.Column : SeriesChartType.Line;
                default: return SeriesChartType.Column;
            }
        }

        private void AddTableSeries()
        {
            var table = Data.BoundTable;
            if (table == null)
                return;
            var numeric = table.Columns.Cast<DataColumn>().Where(c => IsNumeric(c.DataType)).ToList();
            var labelColumn = table.Columns.Cast<DataColumn>().FirstOrDefault(c => c.DataType == typeof(string));
            var rows = table.Rows.Cast<DataRow>().Where(r => r.RowState != DataRowState.Deleted).ToList();
            string RowLabel(int i) => Data.RowLabels != null && i < Data.RowLabels.Length ? Data.RowLabels[i]
                : labelColumn != null ? Convert.ToString(rows[i][labelColumn]) : "Row " + (i + 1);

            if (!Data.SwapRowsAndColumns)
            {
                for (int r = 0; r < rows.Count; r++)
                {
                    var s = NewSeries(RowLabel(r), Series.Count);
                    foreach (var c in numeric)
                        AddPoint(s, c.ColumnName, ToDouble(rows[r][c]));
                    Series.Add(s);
                }
            }
            else
            {
                foreach (var c in numeric)
                {
                    var s = NewSeries(c.ColumnName, Series.Count);
                    for (int r = 0; r < rows.Count; r++)
                        AddPoint(s, RowLabel(r), ToDouble(rows[r][c]));
                    Series.Add(s);
                }
            }
        }

        private static void AddPoint(DvSeries s, string label, double value)
        {
            int i = s.Points.AddXY(label, double.IsNaN(value) ? 0 : value);
            if (double.IsNaN(value))
                s.Points[i].IsEmpty = true;
        }

        private DvSeries NewSeries(string label, int index)
        {
            var s = new DvSeries("S" + index)
            {
                ChartType = SeriesType(index),
                LegendText = LegendText(label),
                ToolTip = ToolTip(),
                BorderWidth = 2,
            };
            if (s.ChartType == SeriesChartType.Column || s.ChartType == SeriesChartType.StackedColumn)
                s["PointWidth"] = Math.Max(0.1, Math.Min(1.0, 0.9 - 0.1 * ColumnChart.ColumnSpacing)).ToString(System.Globalization.CultureInfo.InvariantCulture);
            if (chartType == ChartType.AreaChart)
                s.Color = Color.FromArgb(Math.Min((int)ColorModel.AlphaLevel, 200), ColorModel.ColorOf(index, Math.Max(1, index + 1)));
            return s;
        }

        private string LegendText(string label)
        {
            string format = string.IsNullOrEmpty(Legend.FormatString) ? "<ITEM_LABEL>" : Legend.FormatString;
            var context = new Hashtable { { "ITEM_LABEL", label }, { "SERIES_LABEL", label }, { "LabelData", label } };
            string text = Regex.Replace(format, "<([^>:]+)(:[^>]*)?>", m =>
            {
                string key = m.Groups[1].Value;
                if (key == "ITEM_LABEL" || key == "SERIES_LABEL")
                    return label;
                var renderer = LabelHash?[key] as IRenderLabel;
                if (renderer == null && LabelHash != null && LabelHash.Count == 1)
                    renderer = LabelHash.Values.Cast<object>().First() as IRenderLabel;
                return renderer != null ? renderer.ToString(context) : label;
            });
            return text.Replace("#", "##");
        }

        private string ToolTip()
        {
            if (Tooltips.Format == TooltipStyle.DataXAndY || Tooltips.Format == TooltipStyle.XandY)
                return "#VALX: #VALY";
            string format = Tooltips.FormatString;
            if (string.IsNullOrEmpty(format))
                return "#VALY";
            return Regex.Replace(format, "<([^>:]+)(:([^>]*))?>", m =>
            {
                switch (m.Groups[1].Value)
                {
                    case "SERIES_LABEL": return "#LEGENDTEXT";
                    case "ITEM_LABEL": return "#AXISLABEL";
                    case "DATA_VALUE": return m.Groups[3].Success ? "#VALY{" + m.Groups[3].Value + "}" : "#VALY";
                    case "DATA_VALUE_X": return "#VALX";
                    case "DATA_VALUE_Y": return "#VALY";
                    default: return m.Value;
                }
            });
        }

        private void AddScatterSeries()
        {
            var lineTable = ScatterLineChart.LineData.BoundTable ?? ScatterLineChart.LineData.DataSource as DataTable;
            if (lineTable != null)
            {
                var numeric = lineTable.Columns.Cast<DataColumn>().Where(c => IsNumeric(c.DataType)).ToList();
                if (numeric.Count >= 2)
                {
                    for (int c = 1; c < numeric.Count; c++)
                    {
                        var s = new DvSeries("L" + c) { ChartType = SeriesChartType.Line, LegendText = LegendText(numeric[c].ColumnName), BorderWidth = 2, ToolTip = "#VALX: #VALY" };
                        foreach (DataRow row in lineTable.Rows)
                        {
                            double x = ToDouble(row[numeric[0]]), y = ToDouble(row[numeric[c]]);
                            if (!double.IsNaN(x) && !double.IsNaN(y))
                                s.Points.AddXY(x, y);
                        }
                        Series.Add(s);
                    }
                }
            }
            var scatterTable = ScatterLineChart.ScatterData.BoundTable ?? ScatterLineChart.ScatterData.DataSource as DataTable ?? Data.BoundTable;
            var scatter = ScatterLineChart.Scatter;
            if (scatterTable != null && scatter.ColumnX < scatterTable.Columns.Count && scatter.ColumnY < scatterTable.Columns.Count)
            {
                var s = new DvSeries("Scatter")
                {
                    ChartType = SeriesChartType.Point,
                    LegendText = LegendText(scatterTable.Columns[scatter.ColumnY].ColumnName),
                    ToolTip = "#VALX: #VALY",
                    MarkerStyle = scatter.Icon == SymbolIcon.Square || scatter.Icon == SymbolIcon.HollowSquare ? MarkerStyle.Square
                        : scatter.Icon == SymbolIcon.Diamond ? MarkerStyle.Diamond : scatter.Icon == SymbolIcon.Triangle ? MarkerStyle.Triangle
                        : scatter.Icon == SymbolIcon.Cross ? MarkerStyle.Cross : MarkerStyle.Circle,
                    MarkerSize = scatter.IconSize == SymbolIconSize.Small ? 5 : scatter.IconSize == SymbolIconSize.Large ? 11 : scatter.IconSize == SymbolIconSize.Size1 ? 3 : 8,
                };
                if (scatter.Icon == SymbolIcon.HollowCircle || scatter.Icon == SymbolIcon.HollowSquare)
                {
                    s.MarkerColor = Color.White;
                    s.MarkerBorderColor = ColorModel.ColorOf(Series.Count, Series.Count + 1);
                    s.MarkerBorderWidth = 2;
                }
                foreach (DataRow row in scatterTable.Rows)
                {
                    double x = ToDouble(row[scatter.ColumnX]), y = ToDouble(row[scatter.ColumnY]);
                    if (!double.IsNaN(x) && !double.IsNaN(y))
                        s.Points.AddXY(x, y);
                }
                Series.Add(s);
            }
            if (ChartAreas.Count > 0)
            {
                ChartAreas[0].AxisX.IsStartedFromZero = false;
                ChartAreas[0].AxisX.Interval = 0;
                ChartAreas[0].AxisX.LabelStyle.Format = "0.##";
            }
        }
    }
}
