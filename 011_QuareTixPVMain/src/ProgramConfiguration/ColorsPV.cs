using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using Cursors = System.Windows.Forms.Cursors;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    ///     Maximaler Umfang für das Colorsettingsfenster! Solange es nur im Projekt definiert ist, sind
    ///     alle Farben direkt veränderbar.
    /// </summary>
    public class ColorsPV : IProgrammColors
    {
        #region Singleton

        private static ColorsPV _instance;

        /// <summary>
        /// Lazily created on first access without locking, so two threads racing here could each
        /// construct an instance.
        /// </summary>
        public static ColorsPV Instance => _instance ?? (_instance = new ColorsPV());

        #endregion Singleton

        #region Properties

        /// <summary>
        ///     Farben Header Popups, Rahmen
        /// </summary>
        public Color BordersMainMenuFonts { get; set; }

        /// <summary>
        ///     Hintergrund Menu
        /// </summary>
        public Color MenuBar { get; set; }

        /// <summary>
        ///     Trennbalken im Main-Form
        /// </summary>
        public Color SeperatorInMainform { get; set; }

        /// <summary>
        ///     Streifenfarben im Table, Hintergrund Statuspanel
        /// </summary>
        public Color StripedTableAndBackgroundStatusPanel { get; set; }

        public Color HeadersAndDiagram { get; set; }

        /// <summary>
        ///     Rahmenfarben in zusammengeschalteten Kreisen
        /// </summary>
        public Color BorderAndHeaderWiring { get; set; }

        public Color BackGround { get; set; }

        /// <summary>
        ///     Selektionsfarbe in Tabellen
        /// </summary>
        public Color Selection { get; set; }

        public Color RedFillColor { get; set; }

        public Color RedFont { get; set; }

        public Color GreenFont { get; set; }

        public Color GreenFillColor { get; set; }

        public Color YellowFont { get; set; }

        public Color YellowFillColor { get; set; }

        /// <summary>
        ///     Fenster und Hintergrundfarben für Hilfefenster in MdiNetstuf
        /// </summary>
        public Color Hints { get; set; }

        public Color BottomPanelsBordersToolBars { get; set; }

        public Color MainMenuForeColor { get; set; }

        public Color BorderColor { get; set; }

        /// <summary>
        ///     Balkengraph im Diagramm -> blau und Lachsfarben
        /// </summary>
        public Color DiagramBarBlue { get; set; }

        public Color DiagramBarGreen { get; set; }

        /// <summary>
        ///     Lachsfarben und grauen in 2D-Grafiken
        /// </summary>
        public Color DiagramBarGray { get; set; }

        public Color SplashFontColor { get; set; }

        /// <summary>
        /// Returns a new array on every read, with the same color three times, so every series in
        /// the chart shares one color.
        /// </summary>
        public Color[] CustomChartPalette => new[]
                                                 {
                                                     HeadersAndDiagram, HeadersAndDiagram, HeadersAndDiagram
                                                 };

        /// <summary>
        /// A new array on every read; the order blue, gray, green sets which color each stacked
        /// series gets.
        /// </summary>
        public Color[] StackedBarChartPalette => new[]
                                                     {
                                                         DiagramBarBlue, DiagramBarGray, DiagramBarGreen
                                                     };

        /// <summary>
        /// Maus Animiert 
        /// </summary>
        public Cursor GardazoWaitCursor { get; private set; }

        public Pen PenRed { get; set; }

        public Pen PenGreen { get; set; }

        public Brush BrushRed { get; set; }

        public Brush BrushGreen { get; set; }

        public Brush BrushYellow { get; set; }
        public Pen PenYellow { get; set; }



        #endregion Properties

        #region public-Definitions

        public ColorsPV()
        {
            // Falls back to the standard wait cursor when the animated cursor file is absent, so
            // the property is always set.
            GardazoWaitCursor = System.IO.File.Exists(ConfigInfo.AnimatedMousePath)
                                     ? AdvancedCursor.Create(ConfigInfo.AnimatedMousePath)
                                     : Cursors.WaitCursor;
        }

        /// <summary>
        /// Builds the red, green and yellow brushes and pens from the current fill colors. Call
        /// this after those colors are set and again after changing them; until the first call
        /// these members stay null. Earlier brushes and pens are replaced without being disposed.
        /// </summary>
        public void InitializePaintColors()
        {
            BrushRed = new SolidBrush(RedFillColor);
            PenRed = new Pen(BrushRed);
            BrushGreen = new SolidBrush(GreenFillColor);
            PenGreen = new Pen(BrushGreen);
            BrushYellow = new SolidBrush(YellowFillColor);
            PenYellow = new Pen(BrushYellow);
        }

        #endregion
    }
}
