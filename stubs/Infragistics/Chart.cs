// Replacement written for QuareTix PV: the Infragistics.Win.UltraWinChart chart control. Mono's
// System.Windows.Forms.DataVisualization is a non-working shell (adding a chart area throws
// NotImplementedException), so this control draws with GDI+ itself: titles, legend, axes with
// grid lines, and column, line, area and scatter-line series from the bound DataTable, with
// tooltips. Own code, written from the project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Infragistics.UltraChart.Resources;
using Infragistics.UltraChart.Resources.Appearance;
using Infragistics.UltraChart.Shared.Styles;

namespace Infragistics.Win.UltraWinChart
{
    /// <summary>Draws the bound table: each data row is a series and each numeric column a
    /// category (SwapRowsAndColumns turns this round); scatter-line charts draw X/Y columns.</summary>
    public class UltraChart : Control, ISupportInitialize
    {
        private enum Kind { Column, Line, Area, Point }

        private sealed class PlotSeries
        {
            internal string Label;
            internal string LegendText;
            internal Color Color;
            internal Kind Kind;
            internal double[] X;
            internal double[] Y;
        }

        private ChartType chartType = ChartType.ColumnChart;
        private readonly ToolTip toolTip = new ToolTip();
        private string lastTip;
        private List<PlotSeries> series = new List<PlotSeries>();
        private string[] categories = new string[0];
        private bool dirty = true;
        private List<(RectangleF area, string text)> hitAreas = new List<(RectangleF, string)>();

        public UltraChart()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint, true);
            BackColor = Color.White;
            foreach (ChartSettings s in new ChartSettings[] { Axis, ColorModel, ColumnChart, Data, Legend, ScatterLineChart, TitleBottom, TitleLeft, TitleTop })
                s.Changed += (o, e) => Changed();
            TitleLeft.Visible = TitleBottom.Visible = false;
            Size = new Size(400, 300);
        }

        public AxisAppearance Axis { get; } = new AxisAppearance();
        public BorderAppearance Border { get; } = new BorderAppearance();
        public ColorAppearance ColorModel { get; } = new ColorAppearance();
        public ColumnChartAppearance ColumnChart { get; } = new ColumnChartAppearance();
        /// <summary>
        /// CompositeChart and Effects can be set but are never read by the drawing code of this
        /// control. Infragistics builds composite charts from CompositeChart and draws effects from
        /// Effects.
        /// </summary>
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

        public object DataSource
        {
            get => Data.DataSource;
            set => Data.DataSource = value;
        }

        public void DataBind() => Data.DataBind();

        public void BeginInit() { }
        public void EndInit() => Changed();

        /// <summary>Puts a picture of the chart on the clipboard.</summary>
        public void CopyToClipboard()
        {
            using (var bitmap = new Bitmap(Math.Max(1, Width), Math.Max(1, Height)))
            {
                using (var g = Graphics.FromImage(bitmap))
                    Draw(g, new Rectangle(0, 0, bitmap.Width, bitmap.Height));
                Clipboard.SetImage(bitmap);
            }
        }

        private void Changed()
        {
            dirty = true;
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Draw(e.Graphics, ClientRectangle);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            string tip = null;
            foreach (var (area, text) in hitAreas)
            {
                if (area.Contains(e.Location))
                    tip = text;
            }
            if (tip != lastTip)
            {
                lastTip = tip;
                toolTip.SetToolTip(this, tip);
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                toolTip.Dispose();
            base.Dispose(disposing);
        }

        // ---- data ----

        private static bool IsNumeric(Type t)
        {
            t = Nullable.GetUnderlyingType(t) ?? t;
            return t == typeof(double) || t == typeof(float) || t == typeof(decimal) || t == typeof(int) || t == typeof(long) || t == typeof(short) || t == typeof(byte);
        }

        private static double ToDouble(object v)
        {
            if (v == null || v is DBNull)
                return double.NaN;
            try { return Convert.ToDouble(v, CultureInfo.InvariantCulture); }
            catch (Exception) { return double.NaN; }
        }

        private Kind KindOf(int seriesIndex)
        {
            switch (chartType)
            {
                case ChartType.LineChart: return Kind.Line;
                case ChartType.AreaChart: return Kind.Area;
                // The first series is drawn as columns and every further series as lines, all from
                // the one bound table. Infragistics takes the column part and the line part of
                // this chart type from separate data.
                case ChartType.ColumnLineChart: return seriesIndex == 0 ? Kind.Column : Kind.Line;
                case ChartType.ScatterChart:
                case ChartType.ScatterLineChart: return Kind.Point;
                default: return Kind.Column;
            }
        }

        private void BuildSeries()
        {
            dirty = false;
            series = new List<PlotSeries>();
            categories = new string[0];
            if (chartType == ChartType.ScatterLineChart || chartType == ChartType.ScatterChart)
                BuildScatterSeries();
            else
                BuildTableSeries();
            for (int i = 0; i < series.Count; i++)
            {
                var c = ColorModel.ColorOf(i, series.Count);
                series[i].Color = series[i].Kind == Kind.Area ? Color.FromArgb(Math.Min((int)c.A, 190), c) : c;
                series[i].LegendText = LegendText(series[i].Label);
            }
        }

        private void BuildTableSeries()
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
                categories = numeric.Select(c => c.ColumnName).ToArray();
                for (int r = 0; r < rows.Count; r++)
                    series.Add(new PlotSeries { Label = RowLabel(r), Kind = KindOf(r), Y = numeric.Select(c => ToDouble(rows[r][c])).ToArray() });
            }
            else
            {
                categories = Enumerable.Range(0, rows.Count).Select(RowLabel).ToArray();
                for (int c = 0; c < numeric.Count; c++)
                    series.Add(new PlotSeries { Label = numeric[c].ColumnName, Kind = KindOf(c), Y = rows.Select(r => ToDouble(r[numeric[c]])).ToArray() });
            }
        }

        private void BuildScatterSeries()
        {
            var lineTable = ScatterLineChart.LineData.BoundTable ?? ScatterLineChart.LineData.DataSource as DataTable;
            if (lineTable != null)
            {
                var numeric = lineTable.Columns.Cast<DataColumn>().Where(c => IsNumeric(c.DataType)).ToList();
                for (int c = 1; c < numeric.Count; c++)
                {
                    var points = lineTable.Rows.Cast<DataRow>().Select(r => (x: ToDouble(r[numeric[0]]), y: ToDouble(r[numeric[c]])))
                        .Where(p => !double.IsNaN(p.x) && !double.IsNaN(p.y)).OrderBy(p => p.x).ToList();
                    series.Add(new PlotSeries { Label = numeric[c].ColumnName, Kind = Kind.Line, X = points.Select(p => p.x).ToArray(), Y = points.Select(p => p.y).ToArray() });
                }
            }
            var scatterTable = ScatterLineChart.ScatterData.BoundTable ?? ScatterLineChart.ScatterData.DataSource as DataTable ?? Data.BoundTable;
            var scatter = ScatterLineChart.Scatter;
            if (scatterTable != null && scatter.ColumnX < scatterTable.Columns.Count && scatter.ColumnY < scatterTable.Columns.Count)
            {
                var points = scatterTable.Rows.Cast<DataRow>().Select(r => (x: ToDouble(r[scatter.ColumnX]), y: ToDouble(r[scatter.ColumnY])))
                    .Where(p => !double.IsNaN(p.x) && !double.IsNaN(p.y)).ToList();
                series.Add(new PlotSeries { Label = scatterTable.Columns[scatter.ColumnY].ColumnName, Kind = Kind.Point, X = points.Select(p => p.x).ToArray(), Y = points.Select(p => p.y).ToArray() });
            }
        }

        private string LegendText(string label)
        {
            // Any other token is replaced by the series label, unless it names a LabelHash
            // renderer or LabelHash holds exactly one renderer. Value tokens that Infragistics
            // fills in therefore show the label here.
            string format = string.IsNullOrEmpty(Legend.FormatString) ? "<ITEM_LABEL>" : Legend.FormatString;
            var context = new Hashtable { { "ITEM_LABEL", label }, { "SERIES_LABEL", label }, { "LabelData", label } };
            return Regex.Replace(format, "<([^>:]+)(:[^>]*)?>", m =>
            {
                string key = m.Groups[1].Value;
                if (key == "ITEM_LABEL" || key == "SERIES_LABEL")
                    return label;
                // A token names a renderer of LabelHash; with a single renderer, that one is meant.
                var renderer = LabelHash?[key] as IRenderLabel;
                if (renderer == null && LabelHash != null && LabelHash.Count == 1)
                    renderer = LabelHash.Values.Cast<object>().First() as IRenderLabel;
                return renderer != null ? renderer.ToString(context) : label;
            });
        }

        private string TipText(PlotSeries s, int i)
        {
            string x = s.X != null ? s.X[i].ToString("0.##", CultureInfo.CurrentCulture) : i < categories.Length ? categories[i] : string.Empty;
            string y = s.Y[i].ToString("0.##", CultureInfo.CurrentCulture);
            if (Tooltips.Format == TooltipStyle.DataXAndY || Tooltips.Format == TooltipStyle.XandY || string.IsNullOrEmpty(Tooltips.FormatString))
                return x + ": " + y;
            return Regex.Replace(Tooltips.FormatString, "<([^>:]+)(:([^>]*))?>", m =>
            {
                switch (m.Groups[1].Value)
                {
                    case "SERIES_LABEL": return s.Label;
                    case "ITEM_LABEL": return x;
                    case "DATA_VALUE": return m.Groups[3].Success ? s.Y[i].ToString(m.Groups[3].Value, CultureInfo.CurrentCulture) : y;
                    case "DATA_VALUE_X": return x;
                    case "DATA_VALUE_Y": return y;
                    default: return m.Value;
                }
            });
        }

        // ---- drawing ----

        private static string FormatOf(AxisItem axis)
        {
            var m = Regex.Match(axis.Labels.ItemFormatString ?? string.Empty, "<DATA_VALUE:([^>]*)>");
            return m.Success ? m.Groups[1].Value : "0.##";
        }

        /// <summary>Axis range with "nice" steps, or the custom range.</summary>
        private static (double min, double max, double step) Range(AxisItem axis, IEnumerable<double> values, bool includeZero)
        {
            if (axis.RangeType == AxisRangeType.Custom && axis.RangeMax > axis.RangeMin)
            {
                double st = axis.TickmarkInterval > 0 ? axis.TickmarkInterval : NiceStep((axis.RangeMax - axis.RangeMin) / 5);
                return (axis.RangeMin, axis.RangeMax, st);
            }
            var v = values.Where(d => !double.IsNaN(d) && !double.IsInfinity(d)).ToList();
            double min = v.Count == 0 ? 0 : v.Min(), max = v.Count == 0 ? 1 : v.Max();
            if (includeZero)
            {
                min = Math.Min(0, min);
                max = Math.Max(0, max);
            }
            if (max - min < 1e-12)
            {
                max += 1;
                if (!includeZero || min < 0) min -= 1;
            }
            double step = NiceStep((max - min) / 5);
            return (Math.Floor(min / step) * step, Math.Ceiling(max / step) * step, step);
        }

        private static double NiceStep(double raw)
        {
            if (raw <= 0 || double.IsNaN(raw)) return 1;
            double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
            double f = raw / mag;
            return (f <= 1 ? 1 : f <= 2 ? 2 : f <= 5 ? 5 : 10) * mag;
        }

        private void Draw(Graphics g, Rectangle bounds)
        {
            if (dirty)
                BuildSeries();
            hitAreas = new List<(RectangleF, string)>();
            g.SmoothingMode = SmoothingMode.AntiAlias;
            using (var back = new SolidBrush(BackColor))
                g.FillRectangle(back, bounds);
            var r = Rectangle.Inflate(bounds, -4, -4);

            r = DrawTitle(g, TitleTop, r, DockStyle.Top);
            r = DrawTitle(g, TitleBottom, r, DockStyle.Bottom);
            r = DrawTitle(g, TitleLeft, r, DockStyle.Left);
            if (Legend.Visible && series.Count > 0)
                r = DrawLegend(g, r);
            if (r.Width > 40 && r.Height > 30)
                DrawPlot(g, r);
            if (Border.Thickness > 0)
            {
                using (var pen = new Pen(Border.Color, Border.Thickness))
                    g.DrawRectangle(pen, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);
            }
        }

        private Rectangle DrawTitle(Graphics g, TitleAppearance t, Rectangle r, DockStyle dock)
        {
            if (!t.Visible || string.IsNullOrEmpty(t.Text))
                return r;
            var font = t.Font ?? Font;
            var size = g.MeasureString(t.Text, font);
            int h = (int)Math.Ceiling(size.Height) + 4;
            using (var brush = new SolidBrush(t.FontColor))
            using (var sf = new StringFormat { Alignment = t.HorizontalAlign, LineAlignment = StringAlignment.Center })
            {
                if (dock == DockStyle.Left)
                {
                    var state = g.Save();
                    g.TranslateTransform(r.X + h / 2f, r.Y + r.Height / 2f);
                    g.RotateTransform(-90);
                    sf.Alignment = StringAlignment.Center;
                    g.DrawString(t.Text, font, brush, new RectangleF(-r.Height / 2f, -h / 2f, r.Height, h), sf);
                    g.Restore(state);
                    return new Rectangle(r.X + h, r.Y, r.Width - h, r.Height);
                }
                var rect = dock == DockStyle.Top ? new Rectangle(r.X, r.Y, r.Width, h) : new Rectangle(r.X, r.Bottom - h, r.Width, h);
                g.DrawString(t.Text, font, brush, rect, sf);
                return dock == DockStyle.Top ? new Rectangle(r.X, r.Y + h, r.Width, r.Height - h) : new Rectangle(r.X, r.Y, r.Width, r.Height - h);
            }
        }

        private Rectangle DrawLegend(Graphics g, Rectangle r)
        {
            var font = Legend.Font ?? Font;
            int swatch = 10, gap = 4;
            var sizes = series.Select(s => g.MeasureString(s.LegendText ?? string.Empty, font)).ToList();
            bool vertical = Legend.Location == LegendLocation.Right || Legend.Location == LegendLocation.Left;
            Rectangle area;
            if (vertical)
            {
                int w = Math.Min(r.Width / 2, Math.Max((int)(r.Width * Legend.SpanPercentage / 100.0), (int)sizes.Max(s => s.Width) + swatch + 3 * gap));
                area = Legend.Location == LegendLocation.Right ? new Rectangle(r.Right - w, r.Y, w, r.Height) : new Rectangle(r.X, r.Y, w, r.Height);
                r = Legend.Location == LegendLocation.Right ? new Rectangle(r.X, r.Y, r.Width - w, r.Height) : new Rectangle(r.X + w, r.Y, r.Width - w, r.Height);
            }
            else
            {
                int lines = 1, x = 0;
                foreach (var s in sizes)
                {
                    int iw = (int)s.Width + swatch + 3 * gap;
                    if (x + iw > r.Width && x > 0) { lines++; x = 0; }
                    x += iw;
                }
                int h = Math.Min(r.Height / 2, lines * ((int)sizes.Max(s => s.Height) + gap) + gap);
                area = Legend.Location == LegendLocation.Top ? new Rectangle(r.X, r.Y, r.Width, h) : new Rectangle(r.X, r.Bottom - h, r.Width, h);
                r = Legend.Location == LegendLocation.Top ? new Rectangle(r.X, r.Y + h, r.Width, r.Height - h) : new Rectangle(r.X, r.Y, r.Width, r.Height - h);
            }
            if (Legend.BackgroundColor.A > 0)
                using (var b = new SolidBrush(Legend.BackgroundColor)) g.FillRectangle(b, area);
            if (Legend.BorderThickness > 0 && Legend.BorderColor.A > 0)
                using (var p = new Pen(Legend.BorderColor, Legend.BorderThickness)) g.DrawRectangle(p, area);

            float cx = area.X + gap, cy = area.Y + gap;
            using (var textBrush = new SolidBrush(ForeColor))
            {
                for (int i = 0; i < series.Count; i++)
                {
                    var size = sizes[i];
                    if (!vertical && cx + size.Width + swatch + 2 * gap > area.Right && cx > area.X + gap)
                    {
                        cx = area.X + gap;
                        cy += size.Height + gap;
                    }
                    if (cy + size.Height > area.Bottom + 1)
                    {
                        if (!string.IsNullOrEmpty(Legend.MoreIndicatorText))
                            g.DrawString(Legend.MoreIndicatorText, font, textBrush, area.X + gap, Math.Max(area.Y, area.Bottom - size.Height));
                        break;
                    }
                    using (var b = new SolidBrush(series[i].Color))
                        g.FillRectangle(b, cx, cy + (Math.Min(size.Height, font.Height) - swatch) / 2, swatch, swatch);
                    g.DrawString(series[i].LegendText, font, textBrush, cx + swatch + gap, cy);
                    if (vertical)
                        cy += size.Height + gap;
                    else
                        cx += size.Width + swatch + 3 * gap;
                }
            }
            return r;
        }

        private void DrawPlot(Graphics g, Rectangle r)
        {
            bool scatter = series.Any(s => s.X != null);
            bool anyColumn = series.Any(s => s.Kind == Kind.Column || s.Kind == Kind.Area);
            var yRange = Range(Axis.Y, series.SelectMany(s => s.Y), Data.ZeroAligned || anyColumn);
            var xRange = scatter ? Range(Axis.X, series.Where(s => s.X != null).SelectMany(s => s.X), false) : (0, 1, 1);
            string yFormat = FormatOf(Axis.Y);
            var yFont = Axis.Y.Labels.Font ?? Font;
            var xFont = Axis.X.Labels.Font ?? Font;

            int yLabelWidth = 0;
            if (Axis.Y.Visible && Axis.Y.Labels.Visible)
            {
                for (double v = yRange.min; v <= yRange.max + yRange.step / 2; v += yRange.step)
                    yLabelWidth = Math.Max(yLabelWidth, (int)g.MeasureString(v.ToString(yFormat, CultureInfo.CurrentCulture), yFont).Width);
            }
            bool verticalX = Axis.X.Labels.Orientation == TextOrientation.Vertical || Axis.X.Labels.Orientation == TextOrientation.VerticalLeftFacing
                || (Axis.X.Labels.Orientation == TextOrientation.Custom && Math.Abs(Axis.X.Labels.OrientationAngle) > 45);
            int xLabelHeight = 0;
            if (Axis.X.Visible && Axis.X.Labels.Visible)
            {
                if (scatter || !verticalX)
                    xLabelHeight = xFont.Height + 4;
                else
                    xLabelHeight = Math.Min(r.Height / 3, (int)categories.Select(c => g.MeasureString(c, xFont).Width).DefaultIfEmpty(0).Max() + 4);
            }
            var plot = Rectangle.FromLTRB(r.X + yLabelWidth + 6, r.Y + 6, r.Right - 8, r.Bottom - xLabelHeight - 2);
            if (plot.Width < 10 || plot.Height < 10)
                return;
            if (!Axis.BackColor.IsEmpty)
                using (var b = new SolidBrush(Axis.BackColor)) g.FillRectangle(b, plot);

            float YPos(double v) => (float)(plot.Bottom - (v - yRange.min) / (yRange.max - yRange.min) * plot.Height);
            float XPos(double v) => (float)(plot.X + (v - xRange.Item1) / (xRange.Item2 - xRange.Item1) * plot.Width);

            // value grid and labels
            using (var grid = new Pen(Color.FromArgb(Axis.Y.MajorGridLines.AlphaLevel, Axis.Y.MajorGridLines.Color)) { DashStyle = Axis.Y.MajorGridLines.DrawStyle == LineDrawStyle.Dot ? DashStyle.Dot : DashStyle.Solid })
            using (var labelBrush = new SolidBrush(Axis.Y.Labels.FontColor))
            using (var sf = new StringFormat { Alignment = StringAlignment.Far, LineAlignment = StringAlignment.Center })
            {
                for (double v = yRange.min; v <= yRange.max + yRange.step / 2; v += yRange.step)
                {
                    float y = YPos(v);
                    if (Axis.Y.MajorGridLines.Visible)
                        g.DrawLine(grid, plot.X, y, plot.Right, y);
                    if (Axis.Y.Visible && Axis.Y.Labels.Visible)
                        g.DrawString(v.ToString(yFormat, CultureInfo.CurrentCulture), yFont, labelBrush, new RectangleF(r.X, y - yFont.Height, yLabelWidth + 2, 2 * yFont.Height), sf);
                }
            }

            // category or numeric X labels
            using (var labelBrush = new SolidBrush(Axis.X.Labels.FontColor))
            using (var sf = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Near })
            using (var grid = new Pen(Color.FromArgb(Axis.X.MajorGridLines.AlphaLevel, Axis.X.MajorGridLines.Color)))
            {
                if (scatter)
                {
                    for (double v = xRange.Item1; v <= xRange.Item2 + xRange.Item3 / 2; v += xRange.Item3)
                    {
                        float x = XPos(v);
                        if (Axis.X.MajorGridLines.Visible)
                            g.DrawLine(grid, x, plot.Y, x, plot.Bottom);
                        if (Axis.X.Visible && Axis.X.Labels.Visible)
                            g.DrawString(v.ToString("0.##", CultureInfo.CurrentCulture), xFont, labelBrush, x, plot.Bottom + 2, sf);
                    }
                }
                else if (categories.Length > 0 && Axis.X.Visible && Axis.X.Labels.Visible)
                {
                    float slot = (float)plot.Width / categories.Length;
                    float widest = verticalX ? xFont.Height : categories.Max(c => g.MeasureString(c, xFont).Width);
                    int every = Math.Max(1, (int)Math.Ceiling((widest + 4) / Math.Max(1f, slot)));
                    for (int i = 0; i < categories.Length; i += every)
                    {
                        float cx = plot.X + slot * (i + 0.5f);
                        if (verticalX)
                        {
                            var state = g.Save();
                            g.TranslateTransform(cx, plot.Bottom + 2);
                            g.RotateTransform(-90);
                            g.DrawString(categories[i], xFont, labelBrush, new RectangleF(-xLabelHeight, -xFont.Height / 2f, xLabelHeight, xFont.Height),
                                new StringFormat { Alignment = StringAlignment.Far });
                            g.Restore(state);
                        }
                        else
                            g.DrawString(categories[i], xFont, labelBrush, cx, plot.Bottom + 2, sf);
                    }
                }
            }

            // series
            var columns = series.Where(s => s.Kind == Kind.Column).ToList();
            float groupWidth = categories.Length == 0 ? 0 : (float)plot.Width / categories.Length;
            float spacing = Math.Max(0, ColumnChart.ColumnSpacing) * 2;
            float barWidth = columns.Count == 0 ? 0 : Math.Max(1, (groupWidth * 0.8f - spacing * (columns.Count - 1)) / columns.Count);
            float zeroY = YPos(Math.Max(yRange.min, Math.Min(yRange.max, 0)));
            var oldClip = g.Clip;
            g.SetClip(plot);
            foreach (var s in series.Where(x => x.Kind == Kind.Area))
            {
                var pts = new List<PointF>();
                for (int i = 0; i < s.Y.Length; i++)
                    pts.Add(new PointF(plot.X + groupWidth * (i + 0.5f), YPos(double.IsNaN(s.Y[i]) ? 0 : s.Y[i])));
                if (pts.Count < 2) continue;
                pts.Add(new PointF(pts[pts.Count - 1].X, zeroY));
                pts.Add(new PointF(pts[0].X, zeroY));
                using (var b = new SolidBrush(s.Color)) g.FillPolygon(b, pts.ToArray());
                for (int i = 0; i < s.Y.Length; i++)
                    hitAreas.Add((new RectangleF(pts[i].X - 4, plot.Y, 8, plot.Height), s.Label + ": " + TipText(s, i)));
            }
            for (int c = 0; c < columns.Count; c++)
            {
                var s = columns[c];
                using (var b = new SolidBrush(s.Color))
                {
                    for (int i = 0; i < s.Y.Length; i++)
                    {
                        if (double.IsNaN(s.Y[i])) continue;
                        float x = plot.X + groupWidth * i + groupWidth * 0.1f + c * (barWidth + spacing);
                        float y = YPos(s.Y[i]);
                        var rect = new RectangleF(x, Math.Min(y, zeroY), barWidth, Math.Abs(zeroY - y));
                        g.FillRectangle(b, rect);
                        hitAreas.Add((rect, TipText(s, i)));
                    }
                }
            }
            foreach (var s in series.Where(x => x.Kind == Kind.Line || x.Kind == Kind.Point))
            {
                var pts = new List<PointF>();
                for (int i = 0; i < s.Y.Length; i++)
                {
                    if (double.IsNaN(s.Y[i])) continue;
                    var p = new PointF(s.X != null ? XPos(s.X[i]) : plot.X + groupWidth * (i + 0.5f), YPos(s.Y[i]));
                    pts.Add(p);
                    hitAreas.Add((new RectangleF(p.X - 5, p.Y - 5, 10, 10), TipText(s, i)));
                }
                if (s.Kind == Kind.Line && pts.Count > 1)
                    using (var pen = new Pen(s.Color, 2)) g.DrawLines(pen, pts.ToArray());
                if (s.Kind == Kind.Point || pts.Count == 1)
                    DrawMarkers(g, s, pts);
            }
            g.Clip = oldClip;

            using (var axisPen = new Pen(Axis.X.LineColor, Math.Max(1, Axis.X.LineThickness)))
                if (Axis.X.Visible) g.DrawLine(axisPen, plot.X, plot.Bottom, plot.Right, plot.Bottom);
            using (var axisPen = new Pen(Axis.Y.LineColor, Math.Max(1, Axis.Y.LineThickness)))
                if (Axis.Y.Visible) g.DrawLine(axisPen, plot.X, plot.Y, plot.X, plot.Bottom);
        }

        private void DrawMarkers(Graphics g, PlotSeries s, List<PointF> pts)
        {
            var scatter = ScatterLineChart.Scatter;
            float size = scatter.IconSize == SymbolIconSize.Small ? 5 : scatter.IconSize == SymbolIconSize.Large ? 11 : scatter.IconSize == SymbolIconSize.Size1 ? 3 : 8;
            bool hollow = scatter.Icon == SymbolIcon.HollowCircle || scatter.Icon == SymbolIcon.HollowSquare;
            bool square = scatter.Icon == SymbolIcon.Square || scatter.Icon == SymbolIcon.HollowSquare;
            using (var b = new SolidBrush(s.Color))
            using (var pen = new Pen(s.Color, 2))
            {
                foreach (var p in pts)
                {
                    var rect = new RectangleF(p.X - size / 2, p.Y - size / 2, size, size);
                    if (square)
                    {
                        if (hollow) g.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height); else g.FillRectangle(b, rect);
                    }
                    else if (hollow)
                        g.DrawEllipse(pen, rect);
                    else
                        g.FillEllipse(b, rect);
                }
            }
        }
    }
}
