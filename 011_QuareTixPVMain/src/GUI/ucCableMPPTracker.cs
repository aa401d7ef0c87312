/*
 * Shows the MPP tracker choice and, when the system data has a plan, string counts, string
 * combining and DC disconnector choices. Each user change is passed to the owning ucCable through
 * SetUserInputMPP, SetDCVerknüpfung or SetDCTrenner. The public GuiSchickMachen lays out the rows
 * and caches its arguments. The private overload replays those cached arguments when the link
 * label toggles collapsed mode, so the public overload must run first.
 */
using System;
using System.Windows.Forms;
using QuareTix.PV.Main.GUI.UserControls;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win;

using QuareTix.Common.Forms;
using Infragistics.Win.Misc;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.GUI
{
    public partial class ucCableMPPTracker : UserControl, ICablePageItem
    {

        #region fields
        /// <summary>
        /// Owning cable page; it receives every change forwarded from this control.
        /// </summary>
        ucCable ucpv;
        /// <summary>
        /// Toggled by the link label; when false, the layout collapses the control to a height of
        /// 4*m.
        /// </summary>
        bool vertikal = true;
        /// <summary>
        /// gr, mb and gw hold the group box width, margin and column weights from the last public
        /// GuiSchickMachen call, so the layout can be replayed without arguments.
        /// </summary>
        int gr = 0;
        int mb = 0;
        double[] gw;
        /// <summary>
        /// Chooses the value column: true uses the second column position, false the third.
        /// </summary>
        bool horLayout = true;
        #endregion

        #region Constructor, Destructor
        [MethodImpl(MethodImplOptions.NoInlining)]
        public ucCableMPPTracker(ucCable uc):base()
        {                
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            ucpv = uc;
            initialize();
          }
        #endregion

        #region Methods

        /// <summary>
        /// Initializes visibility of the plan-dependent controls
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void initialize()
        {
            // Read again on each layout pass, so the plan-dependent rows follow the current model
            // state.
            bool isPlan = (ModelClass.Instance.SystemData).HasPlan;
            
            ultraLabelAnzahlSträngeInFeld.Visible = isPlan;
            ultraLabelAnzahlSträngeInFeldValue.Visible = isPlan;
            ultraLabelMaxAnzahlStrings.Visible = isPlan;
            ultraLabelMaxAnzahlSträngeValue.Visible = isPlan;
            checkBoxZusammenfassenDerStränge.Visible = isPlan;
            comboBoxZusammenfassenDerStränge.Visible = isPlan;
            ultraLabelDCTrennschalter.Visible = isPlan;
            comboBoxDCTrennschalter.Visible = isPlan;
        }

        /// <summary>
        /// Erzeugt vertikales oder horizontales Layout
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void GuiSchickMachen(int breite, int m, double[] gewichte)
        {
            gr = this.ultraGroupBox1.Width;
            mb = m;
            gw = gewichte;
            initialize();

            // The columns are fractions of the group box width, truncated to int. For example,
            // with gr=400 and weights {0.4, 0.3}, colPos2=160 and colPos3=160+120=280.
            int colPos2 = (int)(gr * gewichte[0]);
            int colPos3 = colPos2 + (int)(gr * gewichte[1]);
            // Row pitch: the height of one combo box plus the margin.
            int stepY = comboBoxDCTrennschalter.Height + m;

            this.ultraLabelMPPAuswahl.Left = 4*m;
            this.ultraLabelAnzahlSträngeInFeld.Left =ultraLabelMPPAuswahl.Left;
            this.ultraLabelMaxAnzahlStrings.Left = ultraLabelMPPAuswahl.Left;
            this.checkBoxZusammenfassenDerStränge.Left = ultraLabelMPPAuswahl.Left;
            this.ultraLabelDCTrennschalter.Left = ultraLabelMPPAuswahl.Left;
            int colPos = (horLayout) ? colPos2 : colPos3;
            this.comboBoxMPPTrackerAuswahl.Left = colPos;
            this.ultraLabelAnzahlSträngeInFeldValue.Left = colPos;
            this.ultraLabelMaxAnzahlSträngeValue.Left = colPos;
            this.comboBoxZusammenfassenDerStränge.Left = colPos;
            this.comboBoxDCTrennschalter.Left = colPos;
            
            ultraLabelMPPAuswahl.Top = 30;
            ultraLabelAnzahlSträngeInFeld.Top = ultraLabelMPPAuswahl.Top + stepY;
            ultraLabelMaxAnzahlStrings.Top = ultraLabelAnzahlSträngeInFeld.Top + stepY;
            checkBoxZusammenfassenDerStränge.Top = ultraLabelMaxAnzahlStrings.Top + stepY;
            ultraLabelDCTrennschalter.Top = checkBoxZusammenfassenDerStränge.Top + stepY;    
            this.comboBoxMPPTrackerAuswahl.Top = ultraLabelMPPAuswahl.Top;
            this.ultraLabelAnzahlSträngeInFeldValue.Top = ultraLabelAnzahlSträngeInFeld.Top;
            this.ultraLabelMaxAnzahlSträngeValue.Top = ultraLabelMaxAnzahlStrings.Top;
            this.comboBoxZusammenfassenDerStränge.Top = checkBoxZusammenfassenDerStränge.Top;
            this.comboBoxDCTrennschalter.Top = ultraLabelDCTrennschalter.Top; 

            
            // With a plan, all five rows count; otherwise only the first row does. For example,
            // with a combo height of 21 and m=3, stepY is 24, so the height is 30+5*24+6=156 with
            // a plan and 30+24+6=60 without.
            this.Height = (ModelClass.Instance.SystemData.HasPlan) ? ultraLabelDCTrennschalter.Top + stepY + 2*m : ultraLabelMPPAuswahl.Top + stepY+ 2*m;

            if (!vertikal)
            {
                // Collapsed mode overrides the computed height, leaving little more than the link
                // label.
                this.Height = 4 * m;
            }
            
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void RedirectUserInput(object sender)
        {
           
            // The sender is ignored; this does the same as a change of the MPP tracker combo box.
            this.ucpv.SetUserInputMPP();

        }

       
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetHorizontalLayout(bool isHorLayout)
        {
            // Only stored here; it takes effect on the next GuiSchickMachen call.
            horLayout = isHorLayout;
        }
       
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void GuiSchickMachen()
        {
            // gw is only set by the public overload, so this needs that overload to have run
            // first.
            GuiSchickMachen(gr, mb, gw);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void Enable(bool a)
        {
            //Update of TabStop
            foreach (Control c in this.ultraGroupBox1.Controls)
            {
                // In collapsed mode, the hidden inputs drop out of the tab order.
                c.TabStop = a;
            }
            // Re-enabled after the loop so the toggle link stays reachable by keyboard in both
            // modes.
            this.linkLabelVertical.TabStop = true;
        }

        #endregion

        #region EventHandler
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void linkLabelVertical_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            vertikal = !vertikal;
            linkLabelVertical.Text = (vertikal)? Model.Language[42008] : Model.Language[41994];
            Enable(vertikal);
            // This control is laid out first because its height changes, and then the owning page
            // re-arranges around the new height.
            GuiSchickMachen();
            ucpv.GuiSchickMachen();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void comboBoxMPPTrackerAuswahl_SelectedIndexChanged(object sender, EventArgs e)
        {
            
            this.ucpv.SetUserInputMPP();

        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void checkBoxZusammenfassenDerStränge_CheckedChanged(object sender, EventArgs e)
        {
            // The combining choice can only be edited while combining is checked; the owner is
            // notified in both cases.
            comboBoxZusammenfassenDerStränge.Enabled = checkBoxZusammenfassenDerStränge.Checked;
            this.ucpv.SetDCVerknüpfung();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void comboBoxZusammenfassenDerStränge_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.ucpv.SetDCVerknüpfung();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void comboBoxDCTrennschalter_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.ucpv.SetDCTrenner();
        }
        #endregion
    }
}
