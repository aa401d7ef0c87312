/*
 * Lays out one wiring box at fixed pixel positions: a bordered panel for the inverter part, a
 * count label, a bordered panel for the wiring part, and an info icon at the right edge. The
 * inherited parts aTeilWR and aTeilVS are placed into the panels here. Load attaches the click
 * handlers, fills in the count and builds both parts. Adapt grows the box for extra MPP lines and
 * centres the left side vertically.
 */
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Wiring box with one inverter group on its module areas: inverter part on the left, the
    /// wiring part on the right, and the inverter count with a check icon.
    /// </summary>
    public class Verschaltungsbox : AbstractVerschaltungsbox
    {
        private readonly Panel panelWr;
        private readonly Panel panelVs;
        private readonly Label lblWRAnzahl;
        private readonly PictureBox lblWRAnzahlInfo;

        public Verschaltungsbox()
        {
            Width = 560;
            Height = 50;
            panelWr = new Panel { Left = 3, Top = 3, Width = 206, Height = 38, BorderStyle = BorderStyle.FixedSingle };
            panelVs = new Panel { Left = 240, Top = 3, Width = 300, Height = 38, BorderStyle = BorderStyle.FixedSingle };
            lblWRAnzahl = new Label { Left = 212, Top = 12, Width = 26, AutoSize = false, TextAlign = ContentAlignment.MiddleCenter };
            lblWRAnzahlInfo = new PictureBox
            {
                Left = 542, Top = 12, Width = 16, Height = 16, Tag = 1,
                SizeMode = PictureBoxSizeMode.Zoom, Image = Images.meldungen_info, Cursor = Cursors.Hand
            };
            Controls.Add(panelWr);
            Controls.Add(panelVs);
            Controls.Add(lblWRAnzahl);
            Controls.Add(lblWRAnzahlInfo);

            // The count label's colour is set after this call, so the call cannot override it.
            GuiConfig.Instance.ConfigureControls(this);
            lblWRAnzahl.ForeColor = ColorsPV.Instance.BordersMainMenuFonts;

            panelWr.Controls.Add(aTeilWR);
            aTeilWR.Left = 3;
            aTeilWR.Top = 3;
            aTeilWR.Width = 200;
            aTeilWR.Height = 32;

            panelVs.Controls.Add(aTeilVS);
            aTeilVS.Left = 3;
            aTeilVS.Top = 3;
            // The width leaves room inside the bordered panel: 300 - 10 = 290.
            aTeilVS.Width = panelVs.Width - 10;
        }

        public override AbstractVerschaltungsbox ErzeugeVerschaltungsbox()
        {
            return new Verschaltungsbox();
        }

        public override void Load()
        {
            SetClickEvent(this);
            SetDoubleClickEvent(this);
            lblWRAnzahlInfo.MouseClick += Abstract_MouseEnter;

            // The count shows with a suffix; for example, 3 gives "3 x".
            lblWRAnzahl.Text = WRObj1.Haeufigkeit + " x";

            aTeilVS.Load();
            aTeilWR.Load();
        }

        /// <summary>Grows the box by 20 px for each MPP line above two.</summary>
        public override void Adapt()
        {
            if (aTeilVS.WR.MppListe.Count > 2)
            {
                // For example, four MPP lines add 2 x 20 = 40 px, so the 38 px panel becomes 78
                // and the box 90.
                panelVs.Height += TeilVerschaltung.ZeilenHoehe * (aTeilVS.WR.MppListe.Count - 2);
                Height = panelVs.Height + 12;
            }
            // Centres the inverter panel: with a box of 90 and a panel of 38, Top = 45 - 19 = 26.
            // The count label sits 9 px below that, and the 16 px icon at 45 - 8 = 37.
            panelWr.Top = Height / 2 - panelWr.Height / 2;
            lblWRAnzahl.Top = panelWr.Top + 9;
            lblWRAnzahlInfo.Top = Height / 2 - 8;
        }
    }
}
