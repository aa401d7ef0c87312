/*
 * Renders a horizontal scale bar into an off-screen bitmap and shows it in the designer-created
 * picture box. Each constructor stores the bar geometry, sets the red, green and yellow pens to
 * width 3, and then calls one of three paint methods. The four-zone method shows an absolute and a
 * relative range, the two-zone method shows one range, and the one-zone method shows a lower limit
 * open to the right. Every paint method maps values linearly onto pixels from StartX to BalkenEnde
 * on a scale starting at 0, draws ticks with rounded labels below the bar and a black value marker
 * with its text above it. The paint methods are public and clear the same bitmap first, so calling
 * one again replaces the previous drawing.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    public partial class BarControl : UserControl
    {

        /// <summary>
        /// Pixel x where value 0 sits; the row label is drawn from x 0, to the left of it.
        /// </summary>
        int StartX;
        /// <summary>
        /// Pixel y of the bar line; ticks, limit labels and the value marker are placed at fixed
        /// offsets from it.
        /// </summary>
        int HeightY;
        /// <summary>
        /// Pixel x of the scale's right end and also the bitmap width, so anything drawn right of
        /// it is cut off.
        /// </summary>
        int BalkenEnde;
        /// <summary>
        /// Bitmap reused by every paint call and handed to the picture box as its image.
        /// </summary>
        Bitmap pic;

        public BarControl(string Label, int StartX, int HeightY, int BalkenEnde, double AbsMinDim, double AbsMaxDim, double RelMinDim, double RelMaxDim, double Wert, double K_ueberhang)
        {
            // Must come first: the bitmap takes its height from pictureBox1, which exists only
            // after this call.
            InitializeComponent();
            pic = new Bitmap(BalkenEnde, pictureBox1.Height);
            this.StartX = StartX;
            this.HeightY = HeightY;
            this.BalkenEnde = BalkenEnde;

            // These pens are reached through ColorsPV.Instance, so the width change is not local
            // to this control.
            ColorsPV.Instance.PenRed.Width = 3;
            ColorsPV.Instance.PenGreen.Width = 3;
            ColorsPV.Instance.PenYellow.Width = 3;
            Paint4Zones(Label, AbsMinDim, AbsMaxDim, RelMinDim, RelMaxDim, Wert, K_ueberhang);
        }


        /// <summary>
        /// Abs only picks the background color of the bar; the limits and value are drawn the same
        /// way in both cases.
        /// </summary>
        public BarControl(string Label, int StartX, int HeightY, int BalkenEnde, double MinDim, double MaxDim, bool Abs, double Wert, double K_unterhang, double K_ueberhang)
        {
            InitializeComponent();
            pic = new Bitmap(BalkenEnde, pictureBox1.Height);
            this.StartX = StartX;
            this.HeightY = HeightY;
            this.BalkenEnde = BalkenEnde;

            ColorsPV.Instance.PenRed.Width = 3;
            ColorsPV.Instance.PenGreen.Width = 3;
            ColorsPV.Instance.PenYellow.Width = 3;
            Paint2Zones(Label, MinDim, MaxDim, Abs, Wert, K_unterhang, K_ueberhang);
        }

        /// <summary>
        /// nachkommastellen sets the decimal places of the value and limit labels, and Wertlabel is
        /// appended to the value text.
        /// </summary>
        public BarControl(string Label, int StartX, int HeightY, int BalkenEnde, double MinDim, bool Abs, double Wert, string Wertlabel, int nachkommastellen)
        {
            InitializeComponent();
            pic = new Bitmap(BalkenEnde, pictureBox1.Height);
            this.StartX = StartX;
            this.HeightY = HeightY;
            this.BalkenEnde = BalkenEnde;

            ColorsPV.Instance.PenRed.Width = 3;
            ColorsPV.Instance.PenGreen.Width = 3;
            ColorsPV.Instance.PenYellow.Width = 3;
            Paint1Zones(Label, MinDim, Abs, Wert, Wertlabel,nachkommastellen);
        }

        /// <summary>
        /// Zeichnet vier Zonen
        /// </summary>
        public void Paint4Zones(string Label, Double AbsMinDim, Double AbsMaxDim, Double RelMinDim, Double RelMaxDim, Double Wert, double K_ueberhang)
        {
            using (Graphics dc = Graphics.FromImage(pic))
            {
                SolidBrush sbSD = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                SolidBrush sbSDsel = new SolidBrush(Color.Black);
                Pen penSD = new Pen(sbSDsel);
                penSD.Width = 2;
                Pen penSmall = new Pen(sbSD);
                penSmall.Width = 1;


                dc.Clear(Color.White);
                dc.DrawString(Label, GuiConfig.Instance.SmallFont, sbSDsel, new PointF(0, HeightY - 6));


                // Equal absolute limits leave no range to show, so a grey bar with the value at
                // its midpoint replaces the zones. For example, StartX 100 and BalkenEnde 400 put
                // the marker at 250 whatever Wert is.
                if (AbsMaxDim == AbsMinDim)
                {
                    using (Pen greyPen = new Pen(ColorsPV.Instance.SeperatorInMainform) { Width = 3 })
                    {
                        dc.DrawLine(greyPen, StartX, HeightY, this.BalkenEnde, HeightY);
                        string label = Wert.Round(1).ToString();
                        // This is the midpoint between StartX and BalkenEnde.
                        var x = Convert.ToSingle(StartX + (BalkenEnde - StartX) * 0.5);
                        dc.DrawLine(penSD, x, HeightY - 5, x, HeightY + 5);
                        dc.DrawString(label, GuiConfig.Instance.SmallFont, sbSDsel, x - 6, HeightY - 15);
                    }
                    pictureBox1.Image = pic;
                    // Needed here too because the early return skips the disposal at the end of
                    // the method.
                    sbSD.Dispose(); sbSDsel.Dispose(); penSD.Dispose(); penSmall.Dispose();
                    return;
                }

                // Layers are drawn back to front: a red background, then the yellow absolute
                // range, then the green relative range on top.
                dc.DrawLine(ColorsPV.Instance.PenRed, StartX, HeightY, BalkenEnde, HeightY);
                Double RMin = 0;
                // The scale runs from 0 to 10 % beyond the larger of the upper limit and the
                // value, so a non-negative value never lands past BalkenEnde. Example: StartX 100,
                // BalkenEnde 400, AbsMaxDim 50 and Wert 40 give RMax 55 and skalar 300/55 ≈ 5.45
                // pixels per unit.
                Double RMax = Math.Max(AbsMaxDim, Wert) * 1.1;
                Double range = RMax - RMin;
                // range is 0 only when RMax is 0; then only the red line and the row label end up
                // on the bitmap.
                if (range != 0)
                {
                    Double skalar = (BalkenEnde - StartX) / range;

                    // With the example scale, AbsMinDim 10 maps to 100 + 10·5.45 ≈ 154.5 and
                    // AbsMaxDim 50 maps to ≈ 372.7.
                    float AbsMinX = Convert.ToSingle((AbsMinDim - RMin) * skalar + StartX);
                    float AbsMaxX = Convert.ToSingle((AbsMaxDim - RMin) * skalar + StartX);

                    dc.DrawLine(ColorsPV.Instance.PenYellow, AbsMinX, (float)HeightY, AbsMaxX, HeightY);
                    dc.DrawLine(penSmall, AbsMinX, HeightY + 2, AbsMinX, HeightY + 5);
                    // The -6 offset shifts each number left so it sits roughly under its tick.
                    dc.DrawString(AbsMinDim.Round(1).ToString(), GuiConfig.Instance.SmallFont, sbSD, AbsMinX - 6, HeightY + 6);
                    dc.DrawLine(penSmall, AbsMaxX, HeightY + 2, AbsMaxX, HeightY + 5);
                    dc.DrawString(AbsMaxDim.Round(1).ToString(), GuiConfig.Instance.SmallFont, sbSD, AbsMaxX - 6, HeightY + 6);

                    float RelMinX = Convert.ToSingle((RelMinDim - RMin) * skalar + StartX);
                    float RelMaxX = Convert.ToSingle((RelMaxDim - RMin) * skalar + StartX);

                    dc.DrawLine(ColorsPV.Instance.PenGreen, RelMinX, HeightY, RelMaxX, HeightY);
                    dc.DrawLine(penSmall, RelMinX, HeightY + 2, RelMinX, HeightY + 5);
                    dc.DrawString(RelMinDim.Round(1).ToString(), GuiConfig.Instance.SmallFont, sbSD, RelMinX - 6, HeightY + 6);
                    dc.DrawLine(penSmall, RelMaxX, HeightY + 2, RelMaxX, HeightY + 5);
                    dc.DrawString(RelMaxDim.Round(1).ToString(), GuiConfig.Instance.SmallFont, sbSD, RelMaxX - 6, HeightY + 6);

                    float balkenPos = Convert.ToSingle((Wert - RMin) * skalar + StartX);
                    float WertX = balkenPos;
                    String label = Wert.Round(1).ToString();
                    // A value outside the bar is pinned to the nearer end and its label marked.
                    // For example, Wert -3 puts the marker at StartX with the label "-3<".
                    if (balkenPos > BalkenEnde)
                    {
                        WertX = BalkenEnde;
                        label = ">" + label;
                    }
                    if (balkenPos < StartX)
                    {
                        WertX = StartX;
                        label = label + "<";
                    }
                    dc.DrawLine(penSD, WertX, HeightY - 5, WertX, HeightY + 5);
                    dc.DrawString(label, GuiConfig.Instance.SmallFont, sbSDsel, WertX - 6, HeightY - 15);
                }

                pictureBox1.Image = pic;
                sbSD.Dispose(); sbSDsel.Dispose(); penSD.Dispose(); penSmall.Dispose();
            }
        }


        public void Paint2Zones(string Label, Double MinDim, Double MaxDim, bool Abs, Double Wert, double K_unterhang, double K_ueberhang)
        {
            using (Graphics dc = Graphics.FromImage(pic))
            {
                SolidBrush sbSD = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                SolidBrush sbSDsel = new SolidBrush(Color.Black);
                Pen penSD = new Pen(sbSDsel);
                penSD.Width = 2;
                Pen penSmall = new Pen(sbSD);
                penSmall.Width = 1;
                dc.Clear(Color.White);
                // The background color tells the two modes apart: red when Abs is set, yellow
                // otherwise.
                if (Abs)
                    dc.DrawLine(ColorsPV.Instance.PenRed, StartX, HeightY, BalkenEnde, HeightY);
                else
                    dc.DrawLine(ColorsPV.Instance.PenYellow, StartX, HeightY, BalkenEnde, HeightY);

                Double RMin = 0;
                // If both Wert and MaxDim are 0, range is 0 and skalar is set to 0, so all
                // positions fall on StartX.
                Double RMax = Math.Max(Wert, MaxDim) * 1.1;
                Double range = RMax - RMin;
                Double skalar = range != 0 ? (BalkenEnde - StartX) / range : 0;
                // Example: StartX 100, BalkenEnde 400, MaxDim 20 and Wert 30 give RMax 33 and
                // skalar ≈ 9.09. MinDim 10 then lands at ≈ 190.9, MaxDim at ≈ 281.8 and the marker
                // at ≈ 372.7.
                float MinX = Convert.ToSingle((MinDim - RMin) * skalar + StartX);
                float MaxX = Convert.ToSingle((MaxDim - RMin) * skalar + StartX);

                dc.DrawString(Label, GuiConfig.Instance.SmallFont, sbSDsel, new PointF(0, HeightY - 6));

                // The green band covers only MinDim to MaxDim, leaving the background color
                // visible outside that range.
                dc.DrawLine(ColorsPV.Instance.PenGreen, MinX, HeightY, MaxX, HeightY);
                dc.DrawLine(penSmall, MinX, HeightY + 2, MinX, HeightY + 5);
                dc.DrawString(MinDim.Round(1).ToString(), GuiConfig.Instance.SmallFont, sbSD, MinX - 6, HeightY + 6);
                dc.DrawLine(penSmall, MaxX, HeightY + 2, MaxX, HeightY + 5);
                dc.DrawString(MaxDim.Round(1).ToString(), GuiConfig.Instance.SmallFont, sbSD, MaxX - 6, HeightY + 6);


                float balkenPos = Convert.ToSingle((Wert - RMin) * skalar + StartX);
                float WertX = balkenPos;
                String label = Wert.Round(1).ToString();
                if (balkenPos > BalkenEnde)
                {
                    WertX = BalkenEnde;
                    label = ">" + label;
                }
                if (balkenPos < StartX)
                {
                    WertX = StartX;
                    label = label + "<";
                }
                dc.DrawLine(penSD, WertX, HeightY - 5, WertX, HeightY + 5);
                dc.DrawString(label, GuiConfig.Instance.SmallFont, sbSDsel, WertX - 6, HeightY - 15);
                pictureBox1.Image = pic;
                sbSD.Dispose(); sbSDsel.Dispose(); penSD.Dispose(); penSmall.Dispose();
            }
        }

        public void Paint1Zones(string Label, Double MinDim, bool Abs, Double Wert, string Wertlabel, int nachkommastellen)
        {
            using (Graphics dc = Graphics.FromImage(pic))
            {
                SolidBrush sbSD = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                SolidBrush sbSDsel = new SolidBrush(Color.Black);
                Pen penSD = new Pen(sbSDsel);
                penSD.Width = 2;
                Pen penSmall = new Pen(sbSD);
                penSmall.Width = 1;
                dc.Clear(Color.White);
                // Built once because it serves both as the marker label and, measured in pixels,
                // to size the scale.
                string wertInfo = string.Format("{0} {1}", Wert.Round(nachkommastellen), Wertlabel);

                dc.DrawLine((Abs ? ColorsPV.Instance.PenRed : ColorsPV.Instance.PenYellow), StartX, HeightY, BalkenEnde, HeightY);

                // Leaves 30 % headroom beyond the larger of value and limit, more than the other
                // methods, to give the value text room.
                Double RRange = Math.Max(Wert, MinDim) * 1.3;
                Double RMin = 0;
                Double RMax = RRange-RMin;
                Double skalar = RMax != 0 ? (BalkenEnde - StartX) / RMax : 0;
                // Converts the text width from pixels into value units and adds it to the larger
                // of Wert and MinDim. Example: StartX 100, BalkenEnde 400, Wert 20 and MinDim 10
                // give RMax 26 and skalar ≈ 11.54. A 100-pixel text adds ≈ 8.67, so maxValue ≈
                // 28.67.
                Double maxValue = Math.Max(Wert, MinDim) + TextRenderer.MeasureText(wertInfo, this.Font).Width / skalar;

                // When the text would run past the end, the scale is widened. In the example, RMax
                // becomes ≈ 28.67 and skalar ≈ 10.47, moving the value marker to ≈ 309.4.
                if (RMax < maxValue)
                {
                    RMax = Math.Max(RMax, maxValue);
                    skalar = (BalkenEnde - StartX) / RMax;
                }


                float MinX = Convert.ToSingle((MinDim - RMin) * skalar + StartX);


                dc.DrawString(Label, GuiConfig.Instance.SmallFont, sbSDsel, new PointF(0, HeightY - 6));

                // Green runs from the limit to the right end, since only a lower limit is given.
                dc.DrawLine(ColorsPV.Instance.PenGreen, MinX, HeightY,(float)BalkenEnde, HeightY);
                // With a limit of 0, a grey line over the full width is drawn on top of both the
                // background and the green band.
                if (MinDim == 0) {
                    using (Pen greyPen = new Pen(ColorsPV.Instance.SeperatorInMainform)) { 
                        greyPen.Width = 3;
                        dc.DrawLine(greyPen, StartX, HeightY, BalkenEnde, HeightY);
                    }
                }

                dc.DrawLine(penSmall, MinX, HeightY + 2, MinX, HeightY + 5);
                dc.DrawString(MinDim.Round(nachkommastellen).ToString(), GuiConfig.Instance.SmallFont, sbSD, MinX - 6, HeightY + 6);
                

                // Uses the possibly widened skalar, so the marker agrees with the rescaled limit
                // tick.
                float wertpos = Convert.ToSingle((Wert - RMin) * skalar + StartX);
                float WertX = wertpos;
                String label = wertInfo;
                if (wertpos > BalkenEnde)
                {
                    WertX = BalkenEnde;
                    label = ">" + label;
                }
                if (wertpos < StartX)
                {
                    WertX = StartX;
                    label = label + "<";
                }
                dc.DrawLine(penSD, WertX, HeightY - 5, WertX, HeightY + 5);
                dc.DrawString(label, GuiConfig.Instance.SmallFont, sbSDsel, WertX - 6, HeightY - 15);
                pictureBox1.Image = pic;
                sbSD.Dispose(); sbSDsel.Dispose(); penSD.Dispose(); penSmall.Dispose();
            }
        }
    }
}
