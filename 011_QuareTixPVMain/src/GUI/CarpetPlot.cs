/*
 * Renders a year of hourly values as a heatmap bitmap. Draw copies 8760 values into a 365-by-24
 * grid while tracking their min and max, then fills one cell per day (x) and hour (y) with a color
 * from a 256-entry ramp scaled between those extremes. It then adds day and hour ticks and a color
 * legend on the right, and disposes its brushes, pen and font before returning the bitmap to the
 * caller.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using QuareTix.Common.Forms;

namespace QuareTix.PV.Main.GUI
{
    public class CarpetPlot
    {
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static Bitmap Draw(double[] values, int width, int height)
        {
            int count = 0;
            double minval = double.PositiveInfinity, maxval = double.NegativeInfinity;

            // values needs at least 365*24 = 8760 entries or indexing throws, and any extra
            // entries are ignored. NaN fails both comparisons, so it never moves min or max.
            double[][] val = new double[365][];
            for (int i = 0; i < 365; i++)
            {
                val[i] = new double[24];
                for (int j = 0; j < 24; j++)
                {
                    val[i][j] = values[count];
                    if (values[count] < minval)
                        minval = values[count];
                    if (values[count] > maxval)
                        maxval = values[count];
                    count++;
                }
            }
            // If all values are equal, or all are NaN, this is not positive and every cell below
            // gets ramp color 0.
            var valnorm = (maxval - minval);

            Bitmap img = new Bitmap(width, height);
            int w = img.Width;
            int h = img.Height;

            // The left, top and bottom margins are 10% of the width, and the right margin is 15%
            // to hold the legend. For width 1000, the grid is 750 pixels wide.
            int borderx = (int)(w * 0.1), bordery = borderx, borderz = bordery;
            int borderzright = (int)(w * 0.15);

            int grw = w - (borderx) - borderzright, grh = h - (bordery) - borderz;
            // Cells are never smaller than one pixel, so on a small image the grid can spill past
            // the margins.
            double cw = Math.Max(1, grw / 365.0);
            double ch = Math.Max(1, grh / 24.0);

            List<Brush> c = new List<Brush>();
            // Blue rises over indices 0–63 and fades out by 127. Green rises from 64, stays at 255
            // over 127–191, then falls. Red rises from 127.
            for (int i = 0; i < 256; i++)
            {
                int r = (i < 127 ? 0 : Math.Min(255, (i - 127) * 4));
                int g = (i < 64 ? 0 : (i < 127 ? Math.Min(255, (i - 64) * 4) : (i < 192 ? 255 : 255 - 4 * (i - 192))));
                int b = (i < 64 ? Math.Min(255, i * 4) : (i < 128 ? 255 - 4 * (i - 64) : 0));
                c.Add(new SolidBrush(Color.FromArgb(r, g, b)));
            }

            using (Graphics g = Graphics.FromImage(img))
            {
                for (int i = 0; i < 365; i++)
                {
                    for (int j = 0; j < 24; j++)
                    {
                        // Maps min to index 0 and max to 255. For example, with min 0 and max 100,
                        // the value 50 gives index 127.
                        int valcol = valnorm > 0 && !double.IsNaN(val[i][j]) ? (int)((val[i][j] - minval) / valnorm * 255) : 0;
                        double x = (borderx + i * cw);
                        double y = (bordery + j * ch);

                        g.FillRectangle(c[valcol], (float)x, (float)y, (float)cw, (float)ch);
                    }
                }

                Pen penaxis = new Pen(Color.FromArgb(50, 50, 50));
                SolidBrush brushaxis = new SolidBrush(Color.FromArgb(50, 50, 50));
                Font fontaxis = new Font(GuiConfig.Instance.AlsavexFont.Name, 8);

                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;

                // Day ticks sit above the grid every 14 days and carry zero-based day indices.
                for (int i = 0; i < 365; i += 14)
                {
                    double x = (borderx + i * cw);
                    g.DrawLine(penaxis, (float)(x), (float)(bordery), (float)(x), bordery - 5);
                    g.DrawString(i.ToString(), fontaxis, brushaxis, (float)(x) - 5, bordery - 20);
                }
                // Draws 25 ticks so that the last one marks the bottom edge of hour 23.
                for (int i = 0; i <= 24; i++)
                {
                    double y = (bordery + i * ch);
                    g.DrawLine(penaxis, (float)(borderx), (float)(y), borderx - 5, (float)(y));
                    g.DrawString(i.ToString(), fontaxis, brushaxis, borderx - 20, (float)(y) - 5);
                }
                {
                    int count2 = 8;  //Skalenteiler
                    for (int i = 255; i >= 0; i -= count2)
                    {
                        // Integer division leaves 32 swatches of equal height. For a grid height
                        // of 300, h2 is 9, so the legend is 288 pixels tall.
                        int h2 = grh / (256 / count2);
                        g.FillRectangle(c[i], w - borderzright + 20, bordery + (255 - i) / count2 * h2, 20, h2);
                        // Each label is the value at that ramp index, divided by 3600 and then by
                        // 1000, and rounded to one decimal.
                        double rounded = ((minval + (valnorm) / 255d * i) / 3600 / 1000);
                        g.DrawString((Math.Round(rounded, 1)).ToString(), fontaxis, brushaxis, w - borderzright + 45, bordery + (255 - i) / count2 * h2);
                    }
                }
                penaxis.Dispose();
                brushaxis.Dispose();
                fontaxis.Dispose();
            }

            // Brushes are disposed only after the Graphics is released.
            foreach (Brush br in c)
                br.Dispose();

            return img;
        }
    }
}
