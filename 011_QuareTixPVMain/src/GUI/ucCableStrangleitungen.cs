using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using Infragistics.Win.Misc;

namespace QuareTix.PV.Main.GUI
{
    public partial class ucCableStrangleitungen : UserControl, UserControls.ICablePageItem
    {
        /// <summary>
        /// Page that owns this section; collapse toggles ask it to re-layout the whole page, and
        /// user input is forwarded to it.
        /// </summary>
        ucCable Cable;
        public UserControls.ucCableEigenschaften ucKabelEigenschaften;
        /// <summary>
        /// True means expanded despite the name: the constructor starts at true, and false shrinks
        /// the height to 4 * m.
        /// </summary>
        bool Collaps = true;
        int GuiW, GuiM;
        double[] GuiWg;

        /// <summary>
        /// Konstruktor
        /// </summary>
        public ucCableStrangleitungen(ucCable uc)
        {
            InitializeComponent();
            Collaps = true;                     // Kabelliste ausklappen!
            GuiW = 0;
            GuiM = 0;

            ucKabelEigenschaften = new UserControls.ucCableEigenschaften(this);
            groupBoxInhalt.Controls.Add(ucKabelEigenschaften);
            this.ucKabelEigenschaften.Location = new System.Drawing.Point(206, 19);
            this.ucKabelEigenschaften.TabIndex = 2;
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
            // The breite argument is ignored; the stored width is what ReDrawGui replays after a
            // toggle.
            GuiW = groupBoxInhalt.Width;
            GuiM = m;
            // ReDrawGui reuses these, so it must not run before the first GuiSchickMachen call has
            // set GuiWg.
            GuiWg = gewichte;

            ultraLabelStrangleitungen.Left = 4 * m;

            // Example: width 800 with weight 0.25 puts the properties panel at x = 200.
            int E = (int)(GuiW * gewichte[0]);                // Position von "Eigenschaften"
            ucKabelEigenschaften.Left = E;
            bool geht = ucKabelEigenschaften.GuiSchickMachen(GuiW, m, gewichte);     // Layout in Eigenschaften sicherstellen  

            //effektive Höhe der Box bestimmen
            this.Height = ucKabelEigenschaften.Top + ucKabelEigenschaften.Height + 2 * m;
            // Collapsed height 4 * m is applied last so it overrides the content height computed
            // above.
            if (!Collaps) this.Height = 4 * m;   // Layout im eingeklappten Zustand sicherstellen
        }

        /// <summary>
        /// fuer die ganzen Buttons
        /// </summary>
        private void ButtonsTabStopMachen(bool a)
        {
            foreach (Control k in this.groupBoxInhalt.Controls)
                TabStopSetzen(k, a);

            // The toggle link stays tabbable even when everything else is taken out of the tab
            // order, so the section can be reopened by keyboard.
            linkLabelAusklappen.TabStop = true;
        }

        /// <summary>
        /// Sets TabStop on the control and all controls inside it: a container's TabStop leaves
        /// its children tabbable. The other cable sections use it too.
        /// </summary>
        internal static void TabStopSetzen(Control c, bool a)
        {
            c.TabStop = a;
            foreach (Control k in c.Controls)
                TabStopSetzen(k, a);
        }

        /// <summary>
        /// Kabelliste ein- bzw. ausklappen
        /// </summary>
        private void linkLabelAusklappen_Click(object sender, LinkLabelLinkClickedEventArgs e)
        {
            Collaps = !Collaps;  // umklappen
            if (Collaps) linkLabelAusklappen.Text = Lang.GetText(0255);   // "Einklappen"
            else linkLabelAusklappen.Text = Lang.GetText(0285);   // "Ausklappen"

            ButtonsTabStopMachen(Collaps);
            ReDrawGui();
            // The section's height has just changed, so the page must lay out its sections again.
            Cable.GuiSchickMachen();
        }

        /// <summary>
        /// attribute-UserInput entgegen nehmen
        /// Strang als Label, also Name, hat ein Lookup, was aber extra für den Strang bereitsteht. Vorsicht also beim Connect
        /// </summary>
        public void RedirectUserInput(object sender)
        {
            // A button press asks for a suggestion; any other sender counts as an edited
            // attribute.
            if (sender is Button) Cable.LoadStringVorschlag(); // es war ein Button gedrückt
            else Cable.SetUserInputStrang();    // es war einfach ein Attribut in irgendwas

        }
    }
}
