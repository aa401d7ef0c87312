using System.Windows.Forms;
using Infragistics.Win.UltraWinChart;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Overview chart of the on-grid results page (ucResults): one UltraChart that ChartConfig
    /// fills from the overview diagram.
    /// </summary>
    public class ChartÜberblick : UserControl
    {
        public UltraChart ultraChart1;

        public ChartÜberblick()
        {
            ultraChart1 = new UltraChart { Dock = DockStyle.Fill };
            Controls.Add(ultraChart1);
        }

        /// <summary>
        /// Empties the chart: no data, no labels.
        /// </summary>
        public void EmptyLabels()
        {
            ultraChart1.DataSource = null;
            ultraChart1.LabelHash = null;
            ultraChart1.DataBind();
        }
    }
}
