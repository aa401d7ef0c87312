using System;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Load-shedding priority of a consumer group (consumption page): times and states of charge
    /// of the priority with its chart (ucPrioritaet, which writes into the priority).
    /// </summary>
    public class FormChart : Form
    {
        private readonly Prio prio;
        private readonly bool showLoadPanel;

        public FormChart(Prio prio, bool showLoadPanel)
        {
            this.prio = prio;
            this.showLoadPanel = showLoadPanel;
            StartPosition = FormStartPosition.CenterParent;
            Width = 720;
            Height = 480;
            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Bottom };
            var btnClose = new Button { Text = Resources.RS_Schliessen, DialogResult = DialogResult.OK, AutoSize = true };
            buttons.Controls.Add(btnClose);
            AcceptButton = btnClose;
            CancelButton = btnClose;
            Controls.Add(buttons);
            GuiConfig.Instance.ConfigureControls(this);
        }

        /// <summary>The priority control is made on load, when the caption (the group's title) is set.</summary>
        protected override void OnLoad(EventArgs e)
        {
            var control = new ucPrioritaet(prio, Text, showLoadPanel) { Dock = DockStyle.Fill };
            Controls.Add(control);
            control.BringToFront();
            base.OnLoad(e);
        }
    }
}
