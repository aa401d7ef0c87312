namespace QuareTix.PV.Main.Inverter
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;

    using QuareTix.Common;
    using QuareTix.Common.Forms;
    using QuareTix.PV.Main.ProgramConfiguration;

    /// <summary>Paints an image of a multicolored bar.</summary>
    public class BalkenPainter
    {
        #region Constants

        /// <summary>The height of the color bar.</summary>
        private const int Barheight = 4;

        /// <summary>The height of the scale marks.</summary>
        private const int MarkHeight = 10;

        /// <summary>The offset of the text of the grenzwerte.</summary>
        private const int GrenzwerteTextVerticalOffset = 0;

        /// <summary>The vertical start of the current range mark.</summary>
        private const int MarkVStart = 21;

        /// <summary>The vertical start of the text of the range.</summary>
        private const int TextLowerVerticalOffset = 23;

        /// <summary>The vertical start of the colored bar.</summary>
        private const int Barstart = 25;

        #endregion

        #region Fields

        /// <summary>The height of the image.</summary>
        private readonly int heightPaint;

        /// <summary>The width of the image.</summary>
        private readonly int widthPaint;

        /// <summary>The distance between two scale labels.</summary>
        private double abstaende;

        /// <summary>The first scale label value.</summary>
        private int minzahl;

        /// <summary>The pixels per number unit.</summary>
        private double zahlenPerSkaleinheit;

        #endregion

        #region Constructors and Destructors

        /// <summary>Initializes a new instance of the <see cref="BalkenPainter"/> class.</summary>
        /// <param name="widthPaint">The width of the bar.</param>
        /// <param name="heightPaint">The height of the bar.</param>
        public BalkenPainter(int widthPaint, int heightPaint)
        {
            this.widthPaint = widthPaint;
            this.heightPaint = heightPaint;
            this.StartwertAuslegung = 0;
            this.StartwertToleranz = 0;
            this.WerteListe = new List<WertMitLinie>();
            this.GrenzWerteListe = new List<WertMitLinie>();
        }

        #endregion

        #region Public Properties

        /// <summary>Gets or sets the start coordinate for the design range.</summary>
        public double StartwertAuslegung { get; set; }

        /// <summary>Gets or sets the start coordinate for the tollerance range.</summary>
        public double StartwertToleranz { get; set; }

        /// <summary>Gets or sets the actual number values with mark lines.</summary>
        public List<WertMitLinie> WerteListe { get; set; }

        /// <summary>Gets or sets the number values with lines for the upper and lower limit.</summary>
        public List<WertMitLinie> GrenzWerteListe { get; set; }

        /// <summary>Gets or sets the maximal number value.</summary>
        public double MaximaleZeichengroesse { get; set; }

        /// <summary>Gets or sets the minimal number value.</summary>
        public double MinimaleZeichengroesse { get; set; }

        /// <summary>Gets or sets the lowest number value of the bar.</summary>
        public double MinimalerWert { get; set; }

        /// <summary>Gets or sets the range of the diagramm.</summary>
        public double SpanneDerWerte { get; set; }

        /// <summary>Gets or sets the range of the design.</summary>
        public double SpanneDesAuslegungsbereiches { get; set; }

        /// <summary>Gets or sets the range of the tolerance range.</summary>
        public double SpanneDesToleranzbereiches { get; set; }

        /// <summary>Gets or sets the title of the chart.</summary>
        public string TitelGrafik { get; set; }
        #endregion

        #region Properties

        /// <summary>Gets or sets the Graphics to paint on.</summary>
        private Graphics Grafik { get; set; }

        /// <summary>Gets the width of the bar.</summary>
        private int BarWidth
        {
            get
            {
                // Leaves a four-pixel margin on each side; a 200-pixel image gives a 192-pixel
                // bar.
                return this.widthPaint - 8;
            }
        }

        /// <summary>Rounds a to a multiple of b.</summary>
        /// <param name="a">The number to round.</param>
        /// <param name="b">The multiple to round a to.</param>
        /// <returns>Returns a rounded to a multiple of b.</returns>
        private int value2sum(double a, double b)
        {
            // Rounds down, not to the nearest value: a of 37 with b of 5 gives 35, and a of -3
            // gives -5.
            return (Math.Floor(a / b) * b).ToInt();
        }

        /// <summary>Paints the bar.</summary>
        /// <returns>The image of the bar.</returns>
        public Bitmap PaintBar()
        {
            var ausgabeGrafik = new Bitmap(this.widthPaint, this.heightPaint);
            // Picks the spacing of the scale labels from the value span: a span of 150 labels
            // every 10 units, a span of 3000 every 200.
            this.abstaende = SpanneDerWerte < 5 ? 0.5 : SpanneDerWerte < 20 ? 1 : SpanneDerWerte < 50 ? 5 : SpanneDerWerte < 200 ? 10 : SpanneDerWerte < 400 ? 20 : SpanneDerWerte < 1000 ? 50 : SpanneDerWerte < 2000 ? 100 : SpanneDerWerte < 4000 ? 200 : SpanneDerWerte < 10000 ? 500 : 1000;
            using (var grafik1 = Graphics.FromImage(ausgabeGrafik))
            {
                this.Grafik = grafik1;
                grafik1.Clear(Color.White);
                grafik1.SmoothingMode = SmoothingMode.AntiAlias;

                if (this.WithHeader)
                {
                    grafik1.DrawString(TitelGrafik, GuiConfig.Instance.SmallFont, Brushes.Black, new PointF(0, 0));
                }

                var R = ColorsPV.Instance.PenRed;
                // The shared pens are reset to width one before drawing, so a width left by other
                // users of ColorsPV does not carry over.
                R.Width = R.Width = 1;
                ColorsPV.Instance.PenGreen.Width = ColorsPV.Instance.PenGreen.Width = 1;
                ColorsPV.Instance.PenYellow.Width = ColorsPV.Instance.PenYellow.Width = 1;
                // Komplettbalken zeichnen
                this.ZeichneBalkenteil(ColorsPV.Instance.PenRed, ColorsPV.Instance.BrushRed, 4, this.BarWidth - 4);

                // Must be set before any BarSkalenPosition call; a SpanneDerWerte of zero makes it
                // infinite.
                this.zahlenPerSkaleinheit = this.BarWidth / SpanneDerWerte;

                // Darstellung des Auslegungsbereiches
                this.minzahl = value2sum(this.MinimalerWert, this.abstaende);
                this.AnzeigeSkaleZahlen(this.MinimaleZeichengroesse, this.MaximaleZeichengroesse);
                // A tolerance span of zero skips the yellow section entirely.
                if (SpanneDesToleranzbereiches != 0)
                {
                    int tbls;
                    int tble;
                    tbls = this.BarSkalenPosition(this.StartwertToleranz);
                    tble = this.BarSkalenPosition(this.SpanneDesToleranzbereiches);
                    // A start value of zero is pulled in to the four-pixel bar margin and the
                    // width shrinks by the same amount, keeping the section inside the bar.
                    if (this.StartwertToleranz == 0)
                    {
                        tbls = 4;
                        tble -= 4;
                    }

                    this.ZeichneBalkenteil(ColorsPV.Instance.PenYellow, ColorsPV.Instance.BrushYellow, tbls, tble);
                }

                // The design range is drawn after tolerance so green lies over yellow.
                int bs = this.BarSkalenPosition(this.StartwertAuslegung);
                int be = this.BarSkalenPosition(this.SpanneDesAuslegungsbereiches);
                if (this.StartwertAuslegung == 0)
                {
                    bs = 4;
                    be -= 4;
                }

                this.ZeichneBalkenteil(ColorsPV.Instance.PenGreen, ColorsPV.Instance.BrushGreen, bs, be);

                // Zeichnen der Balkengrenzen
                foreach (WertMitLinie grenzWert in this.GrenzWerteListe)
                {
                    int abstand = this.BarSkalenPosition(grenzWert.AbstandAufSkala);
                    string text = grenzWert.Text;
                    // May move the mark and prefix the text when the value lies outside the bar.
                    float textPos = XTextPosition(ref text, ref abstand);
                    grafik1.DrawLine(this.GetPen(), new Point(abstand, TextLowerVerticalOffset), new Point(abstand, this.Barend()));
                    grafik1.DrawString(text, GuiConfig.Instance.SmallFont, this.GetBrush(), new PointF(textPos, grenzWert.IstHochgesetzt ? GrenzwerteTextVerticalOffset : MarkHeight));
                }

                // Zeichnen der aktuellen Balkenmarkierungen
                float[] lastPosObenUnten = { 0, 0 };
                foreach (WertMitLinie zahlMitText in this.WerteListe)
                {
                    int abstand = this.BarSkalenPosition(zahlMitText.AbstandAufSkala);
                    string text = zahlMitText.Text;
                    float textPos = XTextPosition(ref text, ref abstand);
                    int textBreite = PixelBreiteDesTextes(text);
                    int oben = zahlMitText.IstHochgesetzt ? 1 : 0;
                    // lastPosObenUnten holds one running x position for the lower row (index 0)
                    // and one for the raised row (index 1), so labels in the same row move right
                    // and do not overlap earlier ones.
                    if (textPos >= lastPosObenUnten[oben])
                    {
                        lastPosObenUnten[oben] = textPos;
                    }

                    Color textFarbe = Auswahlfarbe(zahlMitText.AbstandAufSkala);

                    var myBrush = new SolidBrush(textFarbe);
                    var markPen = new Pen(textFarbe) { Width = 2 };
                    var TextPosition = new PointF(lastPosObenUnten[oben], zahlMitText.IstHochgesetzt ? GrenzwerteTextVerticalOffset : MarkHeight);
                    grafik1.DrawLine(markPen, new Point(abstand, MarkVStart), new Point(abstand, this.Barend()));
                    grafik1.FillPolygon(myBrush, new[] { new Point(abstand - 3, this.Barend() - 6), new Point(abstand, this.Barend()), new Point(abstand + 3, this.Barend() - 6) });

                    // Clears a white box behind the label so lines or earlier text under it do not
                    // show through.
                    grafik1.FillRectangle(Brushes.White, TextPosition.X - 5, TextPosition.Y, (textBreite + MarkHeight), 12);
                    grafik1.DrawString(text, GuiConfig.Instance.SmallFont, myBrush, TextPosition);
                    markPen.Dispose();
                    myBrush.Dispose();
                    // The next label in this row starts after this one's width.
                    lastPosObenUnten[oben] = lastPosObenUnten[oben] + textBreite;
                }
            }

            return ausgabeGrafik;
        }

        /// <summary>Gets the color for the value-mark.</summary>
        /// <param name="abstand">The coordinate of the mark.</param>
        /// <returns>The selected color.</returns>
        private Color Auswahlfarbe(double abstand)
        {
            // The design range is checked first, so a value inside both ranges is shown green.
            if (abstand >= this.StartwertAuslegung && abstand <= this.StartwertAuslegung + this.SpanneDesAuslegungsbereiches)
            {
                return ColorsPV.Instance.GreenFont;
            }

            if (abstand >= this.StartwertToleranz && abstand <= this.StartwertToleranz + this.SpanneDesToleranzbereiches)
            {
                return ColorsPV.Instance.YellowFont;
            }

            return ColorsPV.Instance.RedFont;
        }

        /// <summary>Paints one single range section.</summary>
        /// <param name="R">The color of the border.</param>
        /// <param name="BrushMuster">The color of the interior.</param>
        /// <param name="Start">The coordinate of the start of the range.</param>
        /// <param name="Ende">The coordinate of the end of the range.</param>
        private void ZeichneBalkenteil(Pen R, Brush BrushMuster, int Start, int Ende)
        {
            // The fourth argument is passed as the width, so Ende must be a width, not an end
            // coordinate.
            this.Grafik.DrawRectangle(R, Start, Barstart, Ende, this.Gesamtbreitezuaddieren());
            this.Grafik.FillRectangle(BrushMuster, Start, Barstart, Ende, this.Gesamtbreitezuaddieren());
        }

        /// <summary>Gets the pixel width of the given string.</summary>
        /// <param name="text">the string to inquire.</param>
        /// <returns>the pixel width of the given string.</returns>
        private int PixelBreiteDesTextes(string text)
        {
            return Convert.ToInt32(this.Grafik.MeasureString(text, GuiConfig.Instance.SmallFont).Width);
        }

        /// <summary>Calculates the text's coordinate for dynamic mark positions.</summary>
        /// <remarks>Move the text into the middle of the mark. Possibly cut at the borders.</remarks>
        /// <param name="text">The string to position.</param>
        /// <param name="markCoordinate">The mark's coordinate.</param>
        /// <returns>The position for the text.</returns>
        private float XTextPosition(ref string text, ref int markCoordinate)
        {
            // Marks outside the bar are clamped to its edges and their text gets an over or under
            // range prefix.
            if (markCoordinate > this.BarWidth || markCoordinate < 4)
            {
                string rangeLogger = markCoordinate > this.BarWidth ? "over range " : "under range ";
                text = string.Format("{0} {1}", rangeLogger, text);
                markCoordinate = markCoordinate > this.BarWidth ? this.BarWidth : 4;
            }

            int textWidth = this.PixelBreiteDesTextes(text);
            int textCoordinate = markCoordinate - textWidth / 2;

            // textes muss IsBarExceeded angepasst werden am Ende des Balken
            if (textCoordinate + textWidth > this.BarWidth)
            {
                // Near the right end the text is moved left so it mostly ends at the mark, with
                // ten pixels beyond it.
                textCoordinate = markCoordinate - textWidth + 10;
            }

            // text muss IsBarExceeded am anfang des balkens angepasst werden
            if (textCoordinate < 4)
            {
                // Applied last, so the left margin wins when a text is wider than the whole bar.
                textCoordinate = 4;
            }

            return textCoordinate;
        }

        /// <summary>Gets the coordinate on the bar for a given number value.</summary>
        /// <param name="abstand">The number to position.</param>
        /// <returns>The coordinate.</returns>
        private int BarSkalenPosition(double abstand)
        {
            // Scales a value into pixels without subtracting MinimalerWert, so values count from
            // the bar's left end.
            return Convert.ToInt32(abstand * this.zahlenPerSkaleinheit);
        }

        /// <summary>Paints the scale marks with their labels.</summary>
        /// <param name="minimum">The lowest number value.</param>
        /// <param name="maximum">The highest number value.</param>
        private void AnzeigeSkaleZahlen(double minimum, double maximum)
        {
            int schritt = 0;
            // Labels start at the rounded-down value minzahl, so the first tick may sit left of
            // the bar start.
            double startPosition = (this.minzahl - minimum) * this.zahlenPerSkaleinheit;
            double zahl = this.minzahl + schritt * this.abstaende;
            // The loop stops before maximum; an abstaende of zero would never end it, but PaintBar
            // always sets at least 0.5.
            while (zahl < maximum)
            {
                int position = Convert.ToInt32(startPosition + this.zahlenPerSkaleinheit * this.abstaende * schritt);
                this.Grafik.DrawLine(this.GetPen(), new Point(position, this.Barscalenstart()), new Point(position, this.Barscalenend()));
                this.Grafik.DrawString(zahl.ToString(), GuiConfig.Instance.SmallFont, this.GetBrush(), new PointF(position - 7, this.HorizontalTextLinePosition()));
                schritt++;
                zahl = this.minzahl + schritt * this.abstaende;
            }
        }

        /// <summary>Gets the top coordinate of the scale marks.</summary>
        /// <returns>The top coordinate.</returns>
        private int Barscalenstart()
        {
            // With a header, scale lines and labels move ten pixels up to fit the thinner bar.
            return this.WithHeader ? 30 : 40;
        }

        /// <summary>Gets the end reference y-coordinate for number description.</summary>
        /// <returns>The reference coordinate.</returns>
        private int Barend()
        {
            return Barstart + this.Gesamtbreitezuaddieren();
        }

        /// <summary>Gets the height of the colored bar.</summary>
        /// <returns>The height of the colored bar.</returns>
        private int Gesamtbreitezuaddieren()
        {
            // With a header the bar is three pixels high, otherwise MarkHeight.
            return this.WithHeader ? 3 : MarkHeight;
        }

        /// <summary>Gets the coordinate for the scale labels.</summary>
        /// <returns>The height of the coordinates.</returns>
        private int HorizontalTextLinePosition()
        {
            return this.WithHeader ? 34 : 44;
        }

        /// <summary>Gets the height of the end reference lines.</summary>
        /// <returns>Gets height of the end reference lines.</returns>
        private int Barscalenend()
        {
            return this.WithHeader ? 32 : 42;
        }

        /// <summary>Gets the pen for scale and limit lines.</summary>
        /// <returns>The pen.</returns>
        private Pen GetPen()
        {
            // Each call returns the shared system pen; the same holds for the brush below.
            return SystemPens.ControlDarkDark;
        }

        /// <summary>Gets the brush for scale and limit texts.</summary>
        /// <returns>The brush.</returns>
        private Brush GetBrush()
        {
            return SystemBrushes.ControlDarkDark;
        }

        /// <summary>Gets or sets a value indicating whether to paint with header.</summary>
        public bool WithHeader { get; set; }
        #endregion
    }
}
