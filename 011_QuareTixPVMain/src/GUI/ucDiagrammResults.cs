using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win.UltraWinChart;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Result diagram as a control: an UltraChart filled by ChartConfig from a Diagramm; also
    /// renders a diagram into a bitmap for the report (ResultsDataPresenter).
    /// </summary>
    public class ucDiagrammResults : UserControl
    {
        private readonly UltraChart chart;

        public ucDiagrammResults()
        {
            chart = new UltraChart { Dock = DockStyle.Fill };
            Controls.Add(chart);
            Size = new Size(800, 450);
        }

        /// <summary>
        /// The diagram drawn at this control's size into a new bitmap.
        /// </summary>
        public Bitmap ToBitmapChart(Diagramm diagramm)
        {
            new ChartConfig().SetDiagramm(diagramm, chart);
            chart.Size = Size;
            var bitmap = new Bitmap(Width, Height);
            chart.DrawToBitmap(bitmap, new Rectangle(0, 0, Width, Height));
            return bitmap;
        }
    }
}
