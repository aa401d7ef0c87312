/*
 * Draws a horizontal scale bar with two numbers on a bitmap that fills the left half of
 * pictureBox1: a lower value edited in relativeVal and an upper value edited in absoluteVal. Every
 * value change in either editor calls PaintModulanzahl. It first ties each editor's bound to the
 * other's current value, then redraws the scale and works out the shared pixels-per-tick in
 * xAchseXSkale. Next it places each editor beside its marker, and finally it pushes the editors
 * apart where they overlap.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// User Control, welches in einem Balken zwei Zahlenwerte darstellt. 
    /// </summary>
    public partial class BalkenZweiZahlen : UserControl
    {
        /// <summary>
        /// Pixels per tick of 10 units. PaintModulanzahl writes it before RectangleFromNumber reads
        /// it, so positions only hold for the current paint.
        /// </summary>
        double xAchseXSkale;

        #region Konstruktor - Properties
        /// <summary>
        /// Konstruktor
        /// </summary>
        public BalkenZweiZahlen()
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls((Control)this);
            // Paints once so the bar shows before any value changes.
            PaintModulanzahl();
        }

        /// <summary>
        /// absoluter Wert Eigenschaft
        /// </summary>
        public double AbsVal
        {
            get
            {
                return Convert.ToDouble(absoluteVal.Value);
            }
            set
            {
                absoluteVal.Value = value;
            }
        }

        /// <summary>
        /// Untergrenze
        /// </summary>
        public double From
        {
            // Lower bound of relativeVal and also the value of the leftmost tick, so the scale
            // labels run from From to From + 80.
            get
            {
                return Convert.ToDouble(relativeVal.MinValue);
            }
            set
            {
                relativeVal.MinValue = value;
            }
        }

        /// <summary>
        /// Lower value, read from relativeVal and shown at the end of the green fill.
        /// </summary>
        public double RelVal
        {
            get
            {
                return Convert.ToDouble(relativeVal.Value);
            }
            set
            {
                relativeVal.Value = value;
            }
        }

        /// <summary>
        /// Obergrenze
        /// </summary>
        public double To
        {
            // Only bounds absoluteVal, since the tick scale does not use it. A value above From +
            // 80 therefore lands to the right of the last tick.
            get
            {
                return Convert.ToDouble(absoluteVal.MaxValue);
            }
            set
            {
                absoluteVal.MaxValue = value;
            }
        }
        #endregion

        /// <summary>
        /// PictureBox mit den Daten füllen
        /// </summary>
        public void PaintModulanzahl()
        {
            // Must run before drawing so that each editor's bound already reflects the other's
            // current value.
            UntergrenzeInBalken();

            // PictureBox mit Leben füllen
            var image = new System.Drawing.Bitmap(pictureBox1.Width, pictureBox1.Height);
            using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(image))
            {
                var tbase = new System.Drawing.SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                var penrot = new System.Drawing.Pen(tbase) { Width = 3 };
                var pen1 = new System.Drawing.Pen(tbase) { Width = 1 };

                // The bar uses only the left half of the picture box; with Width 200 this is 200 /
                // 2 - 8 = 92 pixels.
                var breiteBalken = pictureBox1.Width / 2 - 8;

                g.Clear(System.Drawing.ColorTranslator.FromHtml("#FFFFFF"));

                ColorsPV.Instance.PenYellow.Width = 1;
                // Yellow track from x = 4 to x = breiteBalken, at y 35 to 45; the green and red
                // fills are painted over it.
                g.DrawRectangle(ColorsPV.Instance.PenYellow, 4, 35, breiteBalken - 4, 10);
                g.FillRectangle(ColorsPV.Instance.BrushYellow, 4, 35, breiteBalken - 4, 10);

                // Both operands are int, so 92 / 8 yields 11, not 11.5, before it is stored as a
                // double.
                xAchseXSkale = breiteBalken / 8;

                // Nine ticks, i = 0 to 8, labelled From, From + 10 and so on up to From + 80.
                for (int i = 0; i <= 8; i++)
                {
                    var pos = 4 + Convert.ToInt32(xAchseXSkale * i);

                    g.DrawLine(pen1, new System.Drawing.Point(pos, 50), new System.Drawing.Point(pos, 52));
                    g.DrawString((From + i * 10).ToString(), GuiConfig.Instance.SmallFont, tbase, new System.Drawing.PointF(pos - 5, 55));
                }

                // Pfeil und Balken ziehen; Zahl auf den Balken schreiben
                int posgreen = RectangleFromNumber(relativeVal.Value);
                // Green covers the track from its left edge up to the lower value.
                g.FillRectangle(ColorsPV.Instance.BrushGreen, 4, 35, posgreen - 4, 10);
                g.DrawLine(pen1, new System.Drawing.Point(posgreen, 31), new System.Drawing.Point(posgreen, 45));
                PositionNumericEdit(relativeVal, posgreen);

                int posred = RectangleFromNumber(absoluteVal.Value);
                // Red covers the track from the upper value to its right end at breiteBalken,
                // which leaves yellow between the two markers.
                g.FillRectangle(ColorsPV.Instance.BrushRed, posred, 35, breiteBalken - posred, 10);
                g.DrawLine(penrot, new System.Drawing.Point(posred, 28), new System.Drawing.Point(posred, 45));
                PositionNumericEdit(absoluteVal, posred);

                // Runs after both editors have been placed, because it compares their final Left
                // and Width.
                StakeValues();

                tbase.Dispose();
                penrot.Dispose();
                pen1.Dispose();
            }

            // The new image is assigned before the old one is disposed, so the picture box never
            // holds a disposed bitmap.
            var oldImage = pictureBox1.Image;
            pictureBox1.Image = image;
            if (oldImage != null)
                oldImage.Dispose();
        }

        /// <summary>
        /// Behandlung des Fehlers
        /// </summary>
        /// <param name="sender">Senderobjekt</param>
        /// <param name="e">Event-Argumente</param>
        private void myErrorHandler(object sender, Infragistics.Win.UltraWinEditors.ValidationErrorEventArgs e)
        {
            // Alten Wert wieder zuweisen
            var editor = (Infragistics.Win.UltraWinEditors.UltraNumericEditor)sender;
            // Both editors send their validation errors here, and the cast relies on that.
            editor.Value = editor.Value;
        }

        /// <summary>
        /// Steuerelement-Veränderung durchgeführt -> neu zeichnen
        /// </summary>
        /// <param name="sender">Steuerelement</param>
        /// <param name="e">Event-Argumente</param>
        private void control_ValueChanged(object sender, EventArgs e)
        {
            // Repainting also re-runs UntergrenzeInBalken, so a change to one value moves the
            // other editor's bound.
            PaintModulanzahl();
        }

        private int RectangleFromNumber(object value)
        {
            // One tick stands for 10 units above From: with From at 0 and 11 pixels per tick, a
            // value of 40 lands at 4 + 44 = 48.
            var valueInWatt = (Convert.ToDouble(value) - From) / 10;
            var pos = 4 + Convert.ToInt32(xAchseXSkale * valueInWatt);
            return pos;
        }

        /// <summary>
        /// The first control is the left one. For example, Left 30 and Width 40 end at 70, so a
        /// second control at Left 60 overlaps by 10 and the result is true.
        /// </summary>
        private bool HasOverlappingBorder(System.Windows.Forms.Control greenVal, System.Windows.Forms.Control redVal)
        {
            // positive Zahl bedeutet, sie liegen übereinander
            int off = (greenVal.Left + greenVal.Width) - redVal.Left;
            return off > 0;
        }
        /// <summary>
        /// StakeValues
        /// </summary>
        private void StakeValues()
        {
            // überprüft, ob die Werte übereinander liegen; falls ja so werden diese verschoben
            // nach rechts hin
            {
                // Moves absoluteVal right by exactly the overlap, for example 10 pixels in the
                // case above.
                int checksum = (relativeVal.Left + relativeVal.Width) - absoluteVal.Left;
                if (checksum > 0)
                    absoluteVal.Left = absoluteVal.Left + checksum;
            }

            // nach links hin
            {
                // A negative Left means relativeVal sticks out on the left. It moves right by that
                // amount, and absoluteVal follows only if the two would then overlap.
                int checksum = relativeVal.Left;
                if (checksum < 0)
                {
                    checksum = Math.Abs(checksum);
                    relativeVal.Left = relativeVal.Left + checksum;
                    if (HasOverlappingBorder(relativeVal, absoluteVal))
                        absoluteVal.Left = absoluteVal.Left + checksum;
                }
            }

            // wenn zu weit rechts, dann nach links schieben
            {
                // The limit is the bar's half of the picture box. With Width 200, an editor at
                // Left 70 and Width 40 ends at 110, exceeds 100 by 10 and moves to Left 60.
                int checksum = absoluteVal.Left + absoluteVal.Width - pictureBox1.Width / 2;
                if (checksum <= 0)
                    return;

                absoluteVal.Left = absoluteVal.Left - checksum;
                if (HasOverlappingBorder(relativeVal, absoluteVal))
                    relativeVal.Left = relativeVal.Left - checksum;
            }
        }

        private void PositionNumericEdit(Control control, int pos)
        {
            // The editor starts 20 pixels left of its marker and is then clamped into the range 0
            // to Width / 2.
            control.Left = pos - 20;
            if (control.Left < 0)
                control.Left = 0;
            if ((control.Left + control.Width) > pictureBox1.Width / 2)
                control.Left = pictureBox1.Width / 2 - control.Width;
        }

        private void UntergrenzeInBalken()
        {
            // The lower editor may not go above the upper value, and the upper editor may not go
            // below the lower value. Both use the values as they stand before this paint.
            relativeVal.MaxValue = absoluteVal.Value;
            absoluteVal.MinValue = relativeVal.Value;
        }
    }
}
