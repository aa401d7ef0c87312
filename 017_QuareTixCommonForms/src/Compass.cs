/*
 * Paints a compass rose onto a panel during its paint event, scaled from the panel's height. It
 * draws the four direction letters at the panel edges, a gray circle inset by one font height, and
 * two crossing axes. A two-coloured needle is then drawn from the given angle: a long triangle
 * toward north and a shorter one toward the opposite side. The font, gray pen and hint brush are
 * created per call and disposed at the end.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using QuareTix.Common.Forms;
using QuareTix.Common.Forms.Properties;

namespace QuareTix.Common.Forms
{   
	public class Compass
    {
		/// <summary>
		/// draws a compass
		/// </summary>
		/// <param name="angle">angle in RAD for nord (0 = north)</param>
		/// <param name="p">panel we have to draw on</param>
		/// <param name="e">event arguments from paint event</param>
		/// <param name="colors">color scheme</param>
        public static void DrawCompass(float angle, Panel p, PaintEventArgs e, IProgrammColors colors)
        {            
			e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            e.Graphics.PixelOffsetMode = PixelOffsetMode.HighQuality;

			int p_mitteX = p.Width / 2;
			int p_mitteY = p.Height / 2;

			// Sizes follow the panel height; for example, a height of 300 gives font size 30 and a
			// needle radius of 100.
			int fontSize = p.Height / 10;

			int generalRadius = p.Height / 3;

            Font font = new Font("Arial", fontSize);

            SizeF size = e.Graphics.MeasureString(Resources.RS_NordKurz, font);

			// North and South share this x offset, which centres the measured width of the north
			// label; South is not measured separately.
			float fontCenteringX = p_mitteX - size.Width / 2;
			int fontCenteringY = p_mitteY - font.Height / 2;
			int fontBottomPosY = p.Height - font.Height;

			Pen defaultPen = new Pen(Brushes.Gray);
			defaultPen.Width = 1;
			defaultPen.LineJoin = LineJoin.Bevel;

            SolidBrush grayBrush = new SolidBrush(colors.Hints);
           
            //N S O W
            PointF p1 = new PointF(fontCenteringX,1);
            e.Graphics.DrawString(Resources.RS_NordKurz, font, grayBrush, p1);
            p1.X = fontCenteringX;
            p1.Y = fontBottomPosY;
            e.Graphics.DrawString(Resources.RS_SuedenKurz, font, grayBrush, p1);
            // East sits one font height in from the right edge and West at x = 1, both centred
            // vertically.
            p1.X = (float)p.Width - font.Height;
			p1.Y = fontCenteringY;
            e.Graphics.DrawString(Resources.RS_OstenKurz, font, grayBrush, p1);
            p1.X = 1;
			p1.Y = fontCenteringY;
            e.Graphics.DrawString(Resources.RS_WestenKurz, font, grayBrush, p1);

			//Kreis um Zentrum Zeichnen
			e.Graphics.DrawEllipse(defaultPen, new Rectangle(font.Height + 1, font.Height + 1, p.Width - 2 * font.Height-1, p.Height - 2 * font.Height - 1));
			
			//Mittelachsen zeichnen
			PointF o1 = new PointF(p_mitteX, fontBottomPosY);
			PointF o2 = new PointF(p_mitteX, font.Height);
			e.Graphics.DrawLine(defaultPen, o1, o2);
			// The horizontal axis ends at the right edge of the circle.
			o1.X = p.Width - font.Height;
			o1.Y = p_mitteY;
			o2.X = font.Height;
			o2.Y = p_mitteY;
			e.Graphics.DrawLine(defaultPen, o1, o2);

			const double Rad90Grad = Math.PI / 2;
			const double Rad270Grad = Math.PI * 3 / 2;
           
			// Subtracting 90° makes angle 0 point straight up, because screen y grows downward:
			// cos(-π/2)=0 and sin(-π/2)=-1. A growing angle turns the needle clockwise, and angle2
			// points the opposite way.
			double angle1 = angle - Rad90Grad;
			double angle2 = angle - Rad270Grad;
			float anglecos1 = (float)Math.Cos(angle1);
			float anglesin1 = (float)Math.Sin(angle1);;
			float xLaenge = anglecos1 * generalRadius;
			float yLaenge = anglesin1 * generalRadius;
			float xLaenge2 = (float)Math.Cos(angle2) * generalRadius;
			float yLaenge2 = (float)Math.Sin(angle2) * generalRadius;

			float xVekt3 = xLaenge / 3;
			float yVekt3 = yLaenge / 3;

			// The needle's base points lie at a third of the radius, pushed 6 px either side along
			// the perpendicular. For angle 0 they are (cx-6, cy-r/3) and (cx+6, cy-r/3).
			float neigungHoch6 = anglesin1 * 6;
			float neigungSeit6 = anglecos1 * 6;

			//Punkte ausrechnen
			PointF pu0 = new PointF(p_mitteX + xLaenge, p_mitteY + yLaenge);
			PointF pu1 = new PointF(p_mitteX + xVekt3 + neigungHoch6, p_mitteY + yVekt3 - neigungSeit6);
			PointF pu2 = new PointF(p_mitteX + xVekt3 - neigungHoch6, p_mitteY + yVekt3 + neigungSeit6);

			// The tail tip reaches two thirds of the radius on the opposite side; sharing pu1 and
			// pu2 makes both triangles one diamond.
			PointF pd0 = new PointF(p_mitteX + xLaenge2 / 1.5f, p_mitteY + yLaenge2 / 1.5f);

			PointF[] up = new PointF[3] { pu0, pu1, pu2 };
			PointF[] down = new PointF[3] { pd0, pu1, pu2 };

			//UpPfeil
            using (SolidBrush upBrush = new SolidBrush(colors.BordersMainMenuFonts))
                e.Graphics.FillPolygon(upBrush, up);
            using (SolidBrush downBrush = new SolidBrush(colors.BottomPanelsBordersToolBars))
                e.Graphics.FillPolygon(downBrush, down);
			// The line is drawn after the fills so it stays visible on top of the tail triangle.
			e.Graphics.DrawLine(defaultPen, new PointF(p_mitteX, p_mitteY), new PointF(p_mitteX + xLaenge2, p_mitteY + yLaenge2));
         
			defaultPen.Dispose();
			grayBrush.Dispose();
			font.Dispose();
        }
    }
}
