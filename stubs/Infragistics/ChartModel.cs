// Replacement written for QuareTix PV: the settings objects of the Infragistics chart (axes,
// titles, legend, colours, data, series) that the project's forms and presenters set; the
// control that draws them is in Chart.cs. Own code, written from the project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;

namespace Infragistics.UltraChart.Shared.Styles
{
    public enum AxisLabelLayoutBehaviors { None, Auto, UseCollection }
    public enum AxisRangeType { Automatic, Custom }
    public enum AxisTickStyle { Percentage, DataInterval, Smart }
    public enum ChartType { ColumnChart, BarChart, AreaChart, LineChart, PieChart, ScatterChart, ScatterLineChart, ColumnLineChart, StackColumnChart, Composite }
    public enum ChartTypeData { ContinuousData, Series, SeriesAndContinuousData }
    public enum ColorModels { LinearRange, CustomLinear, CustomRandom, CustomSkin, Grayscale, PureRandom }
    public enum FillHatchStyle { None, Horizontal, Vertical, ForwardDiagonal, BackwardDiagonal, Cross }
    public enum GradientStyle { None, Horizontal, Vertical, ForwardDiagonal, BackwardDiagonal, Elliptical, Circular, Rectangle }
    public enum LegendLocation { Top, Bottom, Left, Right, Free }
    public enum LineDrawStyle { Solid, Dash, Dot, DashDot, DashDotDot }
    public enum NumericAxisType { Linear, Logarithmic }
    public enum PaintElementType { None, SolidFill, Gradient, Hatch, Image, CustomBrush }
    public enum SymbolIcon { None, Circle, Square, Diamond, Triangle, Cross, HollowCircle, HollowSquare, Random }
    public enum SymbolIconSize { Auto, Small, Medium, Large, Size1 }
    public enum TextOrientation { Horizontal, Vertical, VerticalLeftFacing, Custom }
    public enum TooltipStyle { None, DataValue, ItemLabel, XandY, DataXAndY, Custom }
}

namespace Infragistics.UltraChart.Resources
{
    /// <summary>Renders a label text from a context table (key "LabelData" holds the label).</summary>
    public interface IRenderLabel
    {
        string ToString(Hashtable context);
    }
}

namespace Infragistics.UltraChart.Data.Series
{
    /// <summary>A data series of a composite chart.</summary>
    public interface ISeries
    {
        string Key { get; set; }
    }
}

namespace Infragistics.UltraChart.Resources.Appearance
{
    using Infragistics.UltraChart.Data.Series;
    using Infragistics.UltraChart.Shared.Styles;

    /// <summary>Base of the chart's settings objects: tells the chart to redraw when a value changes.</summary>
    public abstract class ChartSettings
    {
        internal event EventHandler Changed;
        protected void OnChanged() => Changed?.Invoke(this, EventArgs.Empty);
        /// <summary>
        /// Only setters that call OnChanged, and children passed to Forward, raise Changed in this
        /// stub. Properties such as ColorBegin, Extent or the gridline settings change silently,
        /// unlike the Infragistics chart, which redraws when its appearance settings change.
        /// </summary>
        internal void Forward(ChartSettings child) => child.Changed += (s, e) => OnChanged();
    }

    public class PaintElement : ChartSettings
    {
        public byte AlphaLevel { get; set; } = 255;
        public Color ColorBegin { get; set; }
        public Color ColorEnd { get; set; }
        public Color[] CustomPalette { get; set; }
        public PaintElementType ElementType { get; set; } = PaintElementType.SolidFill;
        public Color Fill { get; set; }
        public GradientStyle FillGradientStyle { get; set; }
        public byte FillOpacity { get; set; } = 255;
        public Color FillStopColor { get; set; }
        public FillHatchStyle Hatch { get; set; }
        public ColorModels ModelStyle { get; set; }
    }

    /// <summary>Colours of the series: a custom palette, or a range from ColorBegin to ColorEnd.</summary>
    public class ColorAppearance : ChartSettings
    {
        private Color[] customPalette;
        public byte AlphaLevel { get; set; } = 255;
        public Color ColorBegin { get; set; } = Color.SteelBlue;
        public Color ColorEnd { get; set; } = Color.Navy;
        public ColorModels ModelStyle { get; set; }
        public Color[] CustomPalette { get => customPalette; set { customPalette = value; OnChanged(); } }

        /// <summary>
        /// ModelStyle is ignored in this stub. A non-empty CustomPalette is cycled, so index 5 of a
        /// 3-colour palette takes colour 2. Otherwise colours run linearly from ColorBegin to
        /// ColorEnd. In Infragistics, ModelStyle picks the colour model, such as Grayscale or
        /// PureRandom.
        /// </summary>
        internal Color ColorOf(int index, int count)
        {
            Color c;
            if (customPalette != null && customPalette.Length > 0)
                c = customPalette[index % customPalette.Length];
            else
            {
                double f = count <= 1 ? 0 : (double)index / (count - 1);
                c = Color.FromArgb((int)(ColorBegin.R + (ColorEnd.R - ColorBegin.R) * f), (int)(ColorBegin.G + (ColorEnd.G - ColorBegin.G) * f), (int)(ColorBegin.B + (ColorEnd.B - ColorBegin.B) * f));
            }
            return Color.FromArgb(AlphaLevel, c);
        }
    }

    public class MarginsAppearance : ChartSettings
    {
        public int Bottom { get; set; }
        public int Left { get; set; }
        public int Right { get; set; }
        public int Top { get; set; }
    }

    public class AxisMargin { public double Value { get; set; } }

    public class AxisMarginsAppearance
    {
        public AxisMargin Far { get; } = new AxisMargin();
        public AxisMargin Near { get; } = new AxisMargin();
    }

    public class LabelLayoutAppearance
    {
        public AxisLabelLayoutBehaviors Behavior { get; set; }
    }

    public class SeriesLabelsAppearance
    {
        public Font Font { get; set; }
        public Color FontColor { get; set; }
        public string FormatString { get; set; }
        public StringAlignment HorizontalAlign { get; set; }
        public StringAlignment VerticalAlign { get; set; }
        public LabelLayoutAppearance Layout { get; } = new LabelLayoutAppearance();
        public TextOrientation Orientation { get; set; }
        public bool Visible { get; set; }
    }

    public class AxisLabelAppearance : ChartSettings
    {
        private Font font = new Font(FontFamily.GenericSansSerif, 7f);
        private string itemFormatString;
        private TextOrientation orientation;
        private bool visible = true;

        public bool Flip { get; set; }
        public Font Font { get => font; set { font = value; OnChanged(); } }
        public Color FontColor { get; set; } = Color.DimGray;
        public StringAlignment HorizontalAlign { get; set; }
        public StringAlignment VerticalAlign { get; set; }
        public string ItemFormatString { get => itemFormatString; set { itemFormatString = value; OnChanged(); } }
        public LabelLayoutAppearance Layout { get; } = new LabelLayoutAppearance();
        public TextOrientation Orientation { get => orientation; set { orientation = value; OnChanged(); } }
        public int OrientationAngle { get; set; }
        public SeriesLabelsAppearance SeriesLabels { get; } = new SeriesLabelsAppearance();
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
    }

    public class GridLinesAppearance
    {
        public byte AlphaLevel { get; set; } = 255;
        public Color Color { get; set; } = Color.Gainsboro;
        public LineDrawStyle DrawStyle { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class AxisItem : ChartSettings
    {
        private double rangeMin, rangeMax;
        private AxisRangeType rangeType;
        private bool visible = true;

        public AxisItem()
        {
            Forward(Labels);
        }

        public int Extent { get; set; }
        public AxisLabelAppearance Labels { get; } = new AxisLabelAppearance();
        public Color LineColor { get; set; } = Color.DimGray;
        public int LineThickness { get; set; } = 1;
        public GridLinesAppearance MajorGridLines { get; } = new GridLinesAppearance();
        public GridLinesAppearance MinorGridLines { get; } = new GridLinesAppearance { Visible = false };
        public AxisMarginsAppearance Margin { get; } = new AxisMarginsAppearance();
        public NumericAxisType NumericAxisType { get; set; }
        public double RangeMax { get => rangeMax; set { rangeMax = value; OnChanged(); } }
        public double RangeMin { get => rangeMin; set { rangeMin = value; OnChanged(); } }
        public AxisRangeType RangeType { get => rangeType; set { rangeType = value; OnChanged(); } }
        public double TickmarkInterval { get; set; }
        public AxisTickStyle TickmarkStyle { get; set; }
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
    }

    public class AxisAppearance : ChartSettings
    {
        public AxisAppearance()
        {
            foreach (var a in new[] { X, X2, Y, Y2, Z, Z2 })
                Forward(a);
            X2.Visible = Y2.Visible = Z.Visible = Z2.Visible = false;
        }

        public Color BackColor { get; set; } = Color.Empty;
        public PaintElement PE { get; set; } = new PaintElement();
        public AxisItem X { get; } = new AxisItem();
        public AxisItem X2 { get; } = new AxisItem();
        public AxisItem Y { get; } = new AxisItem();
        public AxisItem Y2 { get; } = new AxisItem();
        public AxisItem Z { get; } = new AxisItem();
        public AxisItem Z2 { get; } = new AxisItem();
    }

    public class BorderAppearance
    {
        public Color Color { get; set; } = Color.Gray;
        public int CornerRadius { get; set; }
        public int Thickness { get; set; } = 1;
    }

    public class ColumnChartAppearance : ChartSettings
    {
        private int columnSpacing;
        public int ColumnSpacing { get => columnSpacing; set { columnSpacing = value; OnChanged(); } }
    }

    public class CompositeLegend { }

    public class CompositeLegendsCollection : List<CompositeLegend> { }

    public class SeriesCollection : List<ISeries> { }

    public class CompositeChartAppearance
    {
        public CompositeLegendsCollection Legends { get; } = new CompositeLegendsCollection();
        public SeriesCollection Series { get; } = new SeriesCollection();
    }

    /// <summary>The data of a chart or layer: a table, optional row labels, and orientation.</summary>
    public class DataAppearance : ChartSettings
    {
        public object DataSource { get; set; }
        public bool SwapRowsAndColumns { get; set; }
        public bool ZeroAligned { get; set; }
        internal string[] RowLabels { get; private set; }
        internal DataTable BoundTable { get; private set; }

        public void SetRowLabels(string[] labels)
        {
            RowLabels = labels;
            OnChanged();
        }

        /// <summary>Takes the current DataSource as the data the chart draws.</summary>
        public void DataBind()
        {
            // Only a DataTable or a DataView is taken here. Any other DataSource, such as an array
            // or list that Infragistics charts also bind, leaves BoundTable null.
            BoundTable = DataSource as DataTable ?? (DataSource as DataView)?.ToTable();
            OnChanged();
        }
    }

    public class GradientEffect { }

    public class EffectsCollection : List<object> { }

    public class EffectsAppearance
    {
        public EffectsCollection Effects { get; } = new EffectsCollection();
        public bool Enabled { get; set; }
    }

    public class LegendAppearance : ChartSettings
    {
        private bool visible;
        private LegendLocation location = LegendLocation.Right;

        public Color BackgroundColor { get; set; } = Color.Transparent;
        public Color BorderColor { get; set; } = Color.Transparent;
        public int BorderThickness { get; set; }
        public ChartTypeData DataAssociation { get; set; }
        public Font Font { get; set; }
        /// <summary>Text of each entry: "&lt;ITEM_LABEL&gt;" and keys of the chart's LabelHash are replaced.</summary>
        public string FormatString { get; set; } = "<ITEM_LABEL>";
        public LegendLocation Location { get => location; set { location = value; OnChanged(); } }
        public MarginsAppearance Margins { get; } = new MarginsAppearance();
        public string MoreIndicatorText { get; set; }
        public int SpanPercentage { get; set; } = 25;
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
    }

    public class ScatterChartAppearance
    {
        public int ColumnX { get; set; }
        public int ColumnY { get; set; } = 1;
        public SymbolIcon Icon { get; set; } = SymbolIcon.Circle;
        public SymbolIconSize IconSize { get; set; }
    }

    public class ScatterLineAppearance : ChartSettings
    {
        public ScatterLineAppearance()
        {
            Forward(LineData);
            Forward(ScatterData);
        }

        public DataAppearance LineData { get; } = new DataAppearance();
        public DataAppearance ScatterData { get; } = new DataAppearance();
        public ScatterChartAppearance Scatter { get; } = new ScatterChartAppearance();
    }

    public class TitleAppearance : ChartSettings
    {
        private string text = string.Empty;
        private bool visible = true;

        public int Extent { get; set; } = 26;
        public Font Font { get; set; }
        public Color FontColor { get; set; } = Color.Black;
        public StringAlignment HorizontalAlign { get; set; }
        public MarginsAppearance Margins { get; } = new MarginsAppearance();
        public string Text { get => text; set { text = value; OnChanged(); } }
        public bool Visible { get => visible; set { visible = value; OnChanged(); } }
        public bool WrapText { get; set; }
    }

    public class WinTooltipAppearance
    {
        public TooltipStyle Format { get; set; }
        public string FormatString { get; set; }
        public Color HighlightFillColor { get; set; }
        public Color HighlightOutlineColor { get; set; }
    }

    public class BarChart { }
    public class ColumnChart { }
    public class ColumnChart3DAppearance { }

    public class XYDataPoint
    {
        public XYDataPoint() { }
        public XYDataPoint(double valueX, double valueY) { ValueX = valueX; ValueY = valueY; }
        public PaintElement PE { get; set; }
        public double ValueX { get; set; }
        public double ValueY { get; set; }
    }

    public class XYDataPointCollection : List<XYDataPoint> { }
    public class PaintElementCollection : List<PaintElement> { }

    public class XYDataAppearance
    {
        public string ValueXColumn { get; set; }
        public string ValueYColumn { get; set; }
    }

    public class XYSeries : ISeries
    {
        public string Key { get; set; }
        public string Label { get; set; }
        public XYDataAppearance Data { get; } = new XYDataAppearance();
        public PaintElementCollection PEs { get; } = new PaintElementCollection();
        public XYDataPointCollection Points { get; } = new XYDataPointCollection();
    }

    public class LineAppearanceIcon
    {
        public SymbolIconSize IconSize { get; set; }
        public SymbolIcon Icon { get; set; }
    }

    public class LineAppearance
    {
        public LineAppearance() { }
        public LineAppearance(Infragistics.Win.UltraWinChart.UltraChart chart) { Chart = chart; }
        internal Infragistics.Win.UltraWinChart.UltraChart Chart { get; }
        public LineAppearanceIcon IconAppearance { get; } = new LineAppearanceIcon();
    }
}
