/*
 * Shows one automatic system's header tile: its count as a label, a background tinted from a
 * tolerance code, a quality bar drawn into BarASU and an optional imbalance text. The constructor
 * stores the system and the code and colours the tile once. Callers then drive everything else
 * through write-only properties. Each property either hooks handlers onto the inner controls or
 * redraws or restyles one part.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Inverter;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Header Box für Verkabelung
    /// </summary>
    public partial class HeaderBox : UserControl
    {
        /// <summary>
        /// The system the tile shows. It is also put into VertIndicator.Tag whenever Guete is set.
        /// </summary>
        private readonly AutomaticPvSystem _automatic;
        /// <summary>
        /// Tolerance code: 1 tints the tile yellow, 2 tints it green, and any other value keeps the
        /// designer colours.
        /// </summary>
        private readonly int _isInTolerance;

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="aKonfiguration">RootKonfiguration</param>
        /// <param name="isInTolerance">ist in Toleranz</param>
        public HeaderBox(AutomaticPvSystem aKonfiguration, int isInTolerance)
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            BarASU.BorderStyle = Infragistics.Win.UIElementBorderStyle.None;

            _automatic = aKonfiguration;
            _isInTolerance = isInTolerance;

            SetComponent();
        }

        /// <summary>
        /// Click-Event assoziieren
        /// </summary>
        public EventHandler ClickEvent
        {
            set
            {
                // Each assignment adds the handler to the group box, the label and the control
                // itself. Assigning twice attaches it twice, and this property offers no way to
                // remove it.
                AnlageUltraGroupBox.Click += value;
                AnlageNmberLabel.Click += value;
                Click += value;
            }
        }
        /// <summary>
        /// Double-Click-Event assoziieren
        /// </summary>
        public EventHandler DoubleClickEvent
        {
            set
            {
                AnlageUltraGroupBox.DoubleClick += value;
                AnlageNmberLabel.DoubleClick += value;
                DoubleClick += value;
            }
        }
        /// <summary>
        /// Güte setzen
        /// </summary>
        public double Guete
        {
            set
            {
                VertIndicator.Tag = _automatic;
                // Each set redraws the whole bar; the value is read as a fraction, as worked out
                // in BalkenZeichnen.
                BalkenZeichnen(value);
            }
        }
        /// <summary>
        /// falls keine Güte berechnet worden ist, Warndreieck sowie Balken ausblenden
        /// </summary>
        public bool KeineGueteBerechnet
        {
            set
            {
                VertIndicator.Visible = !value;
                BarASU.Visible = !value;
            }
        }

        /// <summary>
        /// Hover-Event
        /// </summary>
        public MouseEventHandler HoverEvent
        {
            set
            {
                // The handler goes onto the indicator's MouseClick event.
                VertIndicator.MouseClick += value;
            }
        }

        /// <summary>
        /// ist rot
        /// </summary>
        public bool IsRed
        {
            set
            {
                // Only true restyles the text; false leaves the current colour and font in place.
                if (!value)
                    return;

                SchieflastASU.ForeColor = ColorsPV.Instance.RedFont;
                SchieflastASU.Font = GuiConfig.Instance.BoldFont;
            }
        }

        /// <summary>
        /// ist Schieflast
        /// </summary>
        public bool IsSchieflast
        {
            set
            {
                SchieflastASU.Visible = value;
            }
        }

        /// <summary>
        /// Schieflast-Wert darstellen
        /// </summary>
        public double Schieflast
        {
            set
            {
                // The value passes through Round(2) and then into the localized format string.
                SchieflastASU.Text = string.Format(SR.Global.Schieflast, value.Round(2));
            }
        }

        private void SetComponent()
        {
            // The label shows GesAnzahlAutomatic of the stored system.
            AnlageNmberLabel.Text = _automatic.GesAnzahlAutomatic.ToString();

            // Hintergrundfarbe der Beschriftung vom Automat
            if (_isInTolerance == 1)
            {
                AnlageUltraGroupBox.ContentAreaAppearance.BackColor = ColorsPV.Instance.YellowFillColor;
                AnlageUltraGroupBox.ContentAreaAppearance.BorderColor = ColorsPV.Instance.YellowFillColor;
            }

            // Code 1 has already coloured the tile above; any code other than 2 stops here.
            if (_isInTolerance != 2)
                return;

            AnlageUltraGroupBox.ContentAreaAppearance.BackColor = ColorsPV.Instance.GreenFillColor;
            AnlageUltraGroupBox.ContentAreaAppearance.BorderColor = ColorsPV.Instance.GreenFillColor;
        }

        private void BalkenZeichnen(double guete)
        {
            var image = new Bitmap(BarASU.Width, BarASU.Height);
            using (var g = Graphics.FromImage(image))
            {
                g.Clear(Color.White);
                var brushred = new SolidBrush(ColorsPV.Instance.BorderAndHeaderWiring);
                var brushblack = new SolidBrush(ColorsPV.Instance.BordersMainMenuFonts);
                var brushblue = new SolidBrush(ColorsPV.Instance.HeadersAndDiagram);
                var pen1 = new Pen(brushblack);

                // The frame spans x = 4 to Width - 1, and the fill below starts one pixel inside
                // it.
                g.DrawRectangle(pen1, 4, 0, BarASU.Width - 5, BarASU.Height - 1);
                // The fill width is guete times the frame's inner width, so guete is a fraction.
                // With Width 106, 0.5 fills 50 of 100 pixels and 1.0 fills all of them.
                g.FillRectangle(brushred, 5, 1, Convert.ToInt32(guete * (BarASU.Width - 6)), BarASU.Height - 2);

                // Text auf den Balken zeichnen
                g.DrawString(string.Format(SR.FingerKalkulation.ObereGrenzebenchme, guete), GuiConfig.Instance.SmallFont, brushblue, new PointF(35, 1));

                pen1.Dispose();
                brushred.Dispose();
                brushblack.Dispose();
                brushblue.Dispose();
            }
            var oldImage = BarASU.Image as Image;
            BarASU.Image = image;
            // The old bitmap is freed only after the new one is in place, and only if it is a
            // different object.
            if (oldImage != null && !ReferenceEquals(oldImage, image))
                oldImage.Dispose();
        }
    }
}
