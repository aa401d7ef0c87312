/*
 * Stacks the added user controls in a single-column table above a row of Cancel, OK and help
 * buttons. The hosted code reaches the form through IHostView: it enables or disables OK, hides
 * the help button and sets the help callback. The help button calls that callback with this form.
 * OK and Cancel close the form with their DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.GUI.Forms;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Dialog that hosts user controls one below the other (fast selections, horizon, inverter
    /// editor) with OK, Cancel and Help buttons; the error check enables OK through IHostView.
    /// </summary>
    public class FormUcHost : Form, IHostView
    {
        private readonly FlowLayoutPanel buttonPanel = new FlowLayoutPanel();
        private readonly TableLayoutPanel hostPanel = new TableLayoutPanel();
        private readonly Button buttonHelp = new Button();
        private readonly Button buttonOk = new Button { Text = "OK", DialogResult = DialogResult.OK };

        public FormUcHost()
        {
            var buttonCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            buttonHelp.Text = "?";
            // The callback is read at click time, so it can be set after construction. Without a
            // callback the click does nothing.
            buttonHelp.Click += (s, e) => OnShowHelp?.Invoke(this);
            buttonPanel.FlowDirection = FlowDirection.RightToLeft;
            buttonPanel.Dock = DockStyle.Bottom;
            buttonPanel.AutoSize = true;
            // Because the flow runs right to left, Cancel sits at the right edge, OK to its left
            // and help leftmost.
            buttonPanel.Controls.AddRange(new Control[] { buttonCancel, buttonOk, buttonHelp });
            hostPanel.Dock = DockStyle.Fill;
            hostPanel.ColumnCount = 1;
            hostPanel.AutoSize = true;
            Controls.Add(hostPanel);
            Controls.Add(buttonPanel);
            AcceptButton = buttonOk;
            CancelButton = buttonCancel;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(640, 480);
        }

        public AlsavexShowHelp OnShowHelp { get; set; }

        public void SetButtonOk(bool IsEnabled)
        {
            // A disabled OK button also keeps Enter from closing the form with OK.
            buttonOk.Enabled = IsEnabled;
        }

        public void NoHelpButton(bool noHelp)
        {
            buttonHelp.Visible = !noHelp;
        }

        public void AddUserControl(UserControl uc)
        {
            uc.Dock = DockStyle.Fill;
            // Each control gets a row of its own, in the order of the calls.
            hostPanel.RowCount++;
            hostPanel.Controls.Add(uc);
        }
    }
}
