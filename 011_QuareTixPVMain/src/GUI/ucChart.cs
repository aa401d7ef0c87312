/*
 * Renders a fixed day chart of two percentage limit bands into an off-screen bitmap once, in the
 * constructor, and shows it in a picture box. The x axis maps the 1440 minutes of a day onto the
 * plot width, with ticks every four hours. The y axis maps 0–100 % onto the plot height. A thick
 * PenGreen stroke covers the first band from the first time to the second, and PenYellow strokes
 * cover the second band before the first time and after the second. The bitmap lives as long as
 * the control and is released in Dispose.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    public class ucChart : UserControl
    {
        /// <summary>
        /// Owned by the control: the picture box only displays it, and Dispose releases it.
        /// </summary>
        private readonly Bitmap _drawing;

        #region Konstructoren
        /// <summary>
        /// The scaling below treats times as minutes after midnight (0–1440) and limits as
        /// percentages (0–100); the panel size sets the bitmap size.
        /// </summary>
        public ucChart(int uNETimet1, int uNETimet2, int uNELimit1, int uNELimit2, int uNEoLimit1, int uNEoLimit2, int PanelWidth, int Panelheight)
		{
		
			// Must run before the drawing, because the finished bitmap is assigned to _pictureBox
			// at the end.
			InitializeComponent();

			_drawing = new Bitmap(PanelWidth,Panelheight);

            using (Graphics g = Graphics.FromImage(_drawing))
            {
                // Axis lines sit 15 px in from the left, top and bottom, and 35 px are kept free
                // on the right for the time caption.
                var xMaxLine = (float)(PanelWidth - 35);
                const float yMinLine = 15f;

                const float xMinLine = 15f;
                var yMaxLine = (float)(Panelheight - 15);

                // The plot zone is inset a few pixels inside the axes; a 400×200 panel gives x
                // 22–358 and y 22–181, leaving amZoneWidth 332 and amZoneHeigth 156.
                var xMinPlotZone = xMinLine + 5 + 2;
                var xMaxPlotZone = xMaxLine - 6 - 1;
                var yMinPlotZone = yMinLine + 6 + 1;
                var yMaxPlotZone = yMaxLine - 3 - 1;

                var amZoneWidth = xMaxPlotZone - xMinPlotZone - 4;
                var amZoneHeigth = yMaxPlotZone - yMinPlotZone - 3;

                // Pixels per minute of the day; in the 400 px example this is 332 / 1440 ≈ 0.23.
                var kHT = amZoneWidth / (1440);
                // Half of each band's height in pixels, because it divides by 200 rather than 100;
                // adding it to the lower edge gives the band's centre line.
                var LimitBereich2 = (uNEoLimit2 - uNELimit2) *amZoneHeigth/ (200);
                var LimitBereich1 = (uNEoLimit1 - uNELimit1) *amZoneHeigth/ (200);

                // Horizontal lengths of the three segments: t1 to t2, midnight to t1, and t2 to
                // midnight. Together the green and yellow segments cover exactly amZoneWidth.
                var TimeBereich2 = (uNETimet2 - uNETimet1) * kHT;
                var TimeStart = uNETimet1 * kHT;
                var TimeEnd = (1440 - uNETimet2) * kHT;

                // Lower edge of each band, measured up from the bottom of the plot zone.
                var LimitZone = uNELimit1 * amZoneHeigth / 100;
                var LimitZone2 = uNELimit2 * amZoneHeigth / 100;

                // x positions of the two switching times.
                var xdLimitLinie = xMinPlotZone + uNETimet1 * kHT;
                var xdLimitLinie2 = xMinPlotZone + uNETimet2 * kHT;

                var xLimitLinie = xMinPlotZone;

                var fBlack = new SolidBrush(Color.Black);
                var fcolor = new SolidBrush(ColorsPV.Instance.BottomPanelsBordersToolBars);
                var pBlack = new Pen(fBlack, 1);
                var pcolor = new Pen(fcolor, 1);

                // The shared pens get a width equal to the full band height, so a stroke centred
                // in the band fills it from the lower to the upper limit. E.g. limits 20 and 40
                // with height 156 give width 31.2, centred at y 181 − 31.2 − 15.6 = 134.2. These
                // widths stay set on the singleton pens after the control is built.
                ColorsPV.Instance.PenYellow.Width = (uNEoLimit2 - uNELimit2) * amZoneHeigth / 100;
                ColorsPV.Instance.PenGreen.Width = (uNEoLimit1 - uNELimit1) * amZoneHeigth / 100;

                //Weiß
                g.Clear(Color.White);
                //Horizontaler Balken Chart
                g.DrawLine(pBlack, xMinLine, yMaxLine - 3, xMaxLine, yMaxLine - 3);
                //Vertikaler Balken Chart
                g.DrawLine(pBlack, xMinLine + 5, yMaxLine + 3, xMinLine + 5, yMinLine + 3);
                //Y-Achsenbeschriftung Chart
                g.DrawString(Properties.Resources.RS_SOC+"(%)", GuiConfig.Instance.SmallFont, fBlack, 0, 0);
                //X-Achsenbeschriftung Chart
                g.DrawString(Properties.Resources.RS_Zeit, GuiConfig.Instance.SmallFont, fBlack, xMaxLine, yMaxLine - 10);
                //Beschriftung Y-Achse LimitPlot
                g.DrawLine(pBlack, xMinLine, yMaxPlotZone - (amZoneHeigth / 2), xMinLine + 5, yMaxPlotZone - (amZoneHeigth / 2));
                // The 50 % and 100 % labels are shifted left by a fixed amount so the text ends
                // near its tick.
                g.DrawString("50%", GuiConfig.Instance.SmallFont, fBlack, xMinLine - 13, yMaxPlotZone - (amZoneHeigth / 2));
                g.DrawLine(pBlack, xMinLine, yMaxPlotZone - amZoneHeigth, xMinLine + 5, yMaxPlotZone - amZoneHeigth);
                g.DrawString("100%", GuiConfig.Instance.SmallFont, fBlack, xMinLine - 18, yMaxPlotZone - amZoneHeigth);
                //Beschriftung X-Achse
                g.DrawLine(pBlack, xMinPlotZone + 0 + ((amZoneWidth / 6) * 1), yMaxLine, xMinPlotZone + 0 + ((amZoneWidth / 6) * 1), yMaxLine - 5);
                // Six ticks at sixths of the width mark every four hours; the labels are shifted
                // left by 9 or 14 px to roughly centre four- and five-character times.
                g.DrawString("4:00", GuiConfig.Instance.SmallFont, fBlack, (xMinPlotZone + 0 + amZoneWidth / 6 * 1) - 9, yMaxLine);
                g.DrawLine(pBlack, xMinPlotZone + 0 + ((amZoneWidth / 6) * 2), yMaxLine, xMinPlotZone + 0 + ((amZoneWidth / 6) * 2), yMaxLine - 5);
                g.DrawString("8:00", GuiConfig.Instance.SmallFont, fBlack, (xMinPlotZone + 0 + amZoneWidth / 6 * 2) - 9, yMaxLine);
                g.DrawLine(pBlack, xMinPlotZone + 0 + ((amZoneWidth / 6) * 3), yMaxLine, xMinPlotZone + 0 + ((amZoneWidth / 6) * 3), yMaxLine - 5);
                g.DrawString("12:00", GuiConfig.Instance.SmallFont, fBlack, (xMinPlotZone + 0 + amZoneWidth / 6 * 3) - 14, yMaxLine);
                g.DrawLine(pBlack, xMinPlotZone + 0 + ((amZoneWidth / 6) * 4), yMaxLine, xMinPlotZone + 0 + ((amZoneWidth / 6) * 4), yMaxLine - 5);
                g.DrawString("16:00", GuiConfig.Instance.SmallFont, fBlack, (xMinPlotZone + 0 + amZoneWidth / 6 * 4) - 14, yMaxLine);
                g.DrawLine(pBlack, xMinPlotZone + 0 + ((amZoneWidth / 6) * 5), yMaxLine, xMinPlotZone + 0 + ((amZoneWidth / 6) * 5), yMaxLine - 5);
                g.DrawString("20:00", GuiConfig.Instance.SmallFont, fBlack, (xMinPlotZone + 0 + amZoneWidth / 6 * 5) - 14, yMaxLine);
                g.DrawLine(pBlack, xMinPlotZone + 0 + ((amZoneWidth / 6) * 6), yMaxLine, xMinPlotZone + 0 + ((amZoneWidth / 6) * 6), yMaxLine - 5);
                g.DrawString("24:00", GuiConfig.Instance.SmallFont, fBlack, (xMinPlotZone + 0 + amZoneWidth / 6 * 6) - 14, yMaxLine);
                //LimitLinien Max,Min
                g.DrawLine(ColorsPV.Instance.PenGreen, xdLimitLinie, yMaxPlotZone - LimitZone - LimitBereich1, xdLimitLinie + TimeBereich2, yMaxPlotZone - LimitZone - LimitBereich1);
                g.DrawLine(ColorsPV.Instance.PenYellow, xLimitLinie, yMaxPlotZone - LimitZone2 - LimitBereich2, xLimitLinie + TimeStart, yMaxPlotZone - LimitZone2 - LimitBereich2);
                g.DrawLine(ColorsPV.Instance.PenYellow, xdLimitLinie2, yMaxPlotZone - LimitZone2 - LimitBereich2, xdLimitLinie2 + TimeEnd, yMaxPlotZone - LimitZone2 - LimitBereich2);
                //LimitLinienTexte
                SizeF tsHalf = g.MeasureString("1500Wh (200W)", GuiConfig.Instance.AlsavexFont);
               
                float mHalfX = tsHalf.Width / 2;
                float mHalfY = tsHalf.Height / 2;

                g.DrawString("1500Wh (200W)", GuiConfig.Instance.AlsavexFont, fBlack, (xdLimitLinie + TimeBereich2 / 2) - mHalfX, yMaxPlotZone - LimitZone - LimitBereich1 - mHalfY);
                g.DrawString("200Wh (50W)", GuiConfig.Instance.AlsavexFont, fBlack, (xLimitLinie + TimeStart / 2) - mHalfX, yMaxPlotZone - LimitZone2 - LimitBereich2 - mHalfY);
                g.DrawString("200Wh (50W)", GuiConfig.Instance.AlsavexFont, fBlack, (xdLimitLinie2 + TimeEnd / 2) - mHalfX, yMaxPlotZone - LimitZone2 - LimitBereich2 - mHalfY);
                //Bild im Panel anzeigen
                _pictureBox.Image = _drawing;

                // The using block releases the Graphics object; the brushes and pens made here are
                // released by hand.
                pBlack.Dispose();
                pcolor.Dispose();
                fBlack.Dispose();
                fcolor.Dispose();
            }

		}

		#endregion Konstructoren

        #region Designer

        private IContainer components = null;
        private PictureBox _pictureBox;

        /// <summary>
        /// Releases the designer components and the chart bitmap only on explicit disposal, not
        /// from a finalizer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            if (disposing && _drawing != null)
            {
                _drawing.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: the picture box's size and placement come from the resource file.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(ucChart));
            _pictureBox = new PictureBox();
            ((ISupportInitialize)_pictureBox).BeginInit();
            SuspendLayout();
            // _pictureBox
            _pictureBox.BackColor = Color.Transparent;
            resources.ApplyResources(_pictureBox, "_pictureBox");
            _pictureBox.Name = "_pictureBox";
            _pictureBox.TabStop = false;
            // ucChart
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(_pictureBox);
            Name = "ucChart";
            ((ISupportInitialize)_pictureBox).EndInit();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion Designer
	}
}
