using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Calculation;
using QuareTix.PV.IoC;
using QuareTix.PV.Main.GUI.UserControls;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI
{
    public partial class ucCableDCHauptleitung : UserControl, UserControls.ICablePageItem
    {
        ucCable Cable;
        public UserControls.ucCableEigenschaften ucKabelEigenschaften;
        /// <summary>
        /// Second panel for the uncoupled lines, placed below the main DC panel and created
        /// disabled.
        /// </summary>
        public UserControls.ucCableEigenschaften ucKabelEigenschaftenUngekoppelte;
        /// <summary>
        /// True means expanded; false collapses the section to 4 * m.
        /// </summary>
        bool CollapsDC = true;
        int GuiW, GuiM;
        double[] GuiWg;

        public ucCableDCHauptleitung(ucCable uc)       // Konstruktor
        {
            InitializeComponent();
            CollapsDC = true;	// ausklappen
            GuiW = 0;
            GuiM = 0;

            ucKabelEigenschaften = new UserControls.ucCableEigenschaften(this);
            ucKabelEigenschaftenUngekoppelte = new UserControls.ucCableEigenschaften(this);
            groupBoxInhalt.Controls.Add(ucKabelEigenschaften);
            groupBoxInhalt.Controls.Add(ucKabelEigenschaftenUngekoppelte);
            this.ucKabelEigenschaften.Location = new System.Drawing.Point(206, 19);
            this.ucKabelEigenschaften.TabIndex = 2;
            this.ucKabelEigenschaftenUngekoppelte.Location = new System.Drawing.Point(206, 55);
            this.ucKabelEigenschaftenUngekoppelte.TabIndex = 4;
            this.ucKabelEigenschaftenUngekoppelte.Enabled = false;
            GuiConfig.Instance.ConfigureControls(this);

            this.Cable = uc;
        }

        private void ReDrawGui()
        {
            GuiSchickMachen(GuiW, GuiM, GuiWg);
        }

        /// <summary>
        /// Layoutfunktion der Gruppe
        /// </summary>
        /// <param name="breite">wird nicht verwendet, es zählt die Breite von groupBoxInhalt</param>
        /// <param name="m">Abstandseinheit</param>
        /// <param name="gewichte">Spaltengewichte, gewichte[0] bestimmt die Position der Eigenschaften</param>
        public void GuiSchickMachen(int breite, int m, double[] gewichte)
        {
            GuiW = groupBoxInhalt.Width;
            GuiM = m;
            GuiWg = gewichte;

            ultraLabelDCLeitung.Left = 4 * m;
            ultraLabelUngekoppelte.Left = 4 * m;

            // The panels lay themselves out first so their heights are final before the stacking
            // below uses them.
            bool geht = ucKabelEigenschaften.GuiSchickMachen(GuiW, m, gewichte);
            ucKabelEigenschaftenUngekoppelte.GuiSchickMachen(GuiW, m, gewichte);

            // Both panels share the same left edge, taken from gewichte[0] of the group box width.
            int E = (int)(GuiW * gewichte[0]);
            ucKabelEigenschaften.Left = E;
            ucKabelEigenschaftenUngekoppelte.Left = E;

            // The uncoupled panel sits directly under the main panel, and its label is offset by
            // one unit m.
            ucKabelEigenschaftenUngekoppelte.Top =  ucKabelEigenschaften.Top + ucKabelEigenschaften.Height;
            ultraLabelUngekoppelte.Top = ucKabelEigenschaftenUngekoppelte.Top + m;

            //effektive Höhe der Box bestimmen
            this.Height = ucKabelEigenschaftenUngekoppelte.Visible ? ucKabelEigenschaftenUngekoppelte.Top + ucKabelEigenschaftenUngekoppelte.Height + 2*m :
                                    ucKabelEigenschaften.Top + ucKabelEigenschaften.Height + 2*m;
            // Applied last so the collapsed height of 4 * m wins over the computed height, which
            // depends on whether the uncoupled panel is visible.
            if (!CollapsDC) this.Height = 4 * m;                // Layout im Eingeklappterzustand sicherstellen
        }

        /// <summary>
        /// attribute-UserInput entgegen nehmen
        /// Strang als Label, also Name, hat ein Lookup, was aber extra für den Strang bereitsteht. Vorsicht also beim Connect
        /// </summary>
        public void RedirectUserInput(object sender)
        {
            // A button press requests a DC suggestion; any other sender is treated as attribute
            // input for the DC line.
            if (sender is Button)
                Cable.LoadDcVorschlag(); // es war ein Button gedrückt...
            else Cable.SetUserInputDCLeitung();    // es war einfach ein Attribut in irgendwas
        }

        /// <summary>
        /// fuer die ganzen Buttons
        /// </summary>
        private void ButtonsTabStopMachen(bool a)
        {
            foreach (Control k in this.groupBoxInhalt.Controls)
                ucCableStrangleitungen.TabStopSetzen(k, a);

            // Keeps the toggle link reachable by keyboard after all group box controls lose their
            // tab stops.
            linkLabelAusklappen.TabStop = true;
        }

        private void linkLabelAusklappen_Click(object sender, LinkLabelLinkClickedEventArgs e)
        {
            CollapsDC = !CollapsDC;  // umklappen
            if (CollapsDC) linkLabelAusklappen.Text = Lang.GetText(0229);// "Einklappen"
            else linkLabelAusklappen.Text = Lang.GetText(0227); // "Ausklappen";

            ButtonsTabStopMachen(CollapsDC);
            ReDrawGui();
            // The height changed, so the page re-lays out all sections.
            Cable.GuiSchickMachen();
        }
    }
}
