/*
 * Shows a text in a read-only, vertically scrolling multi-line box above an OK button. The caller
 * sets the text with SetMessages, and OK or Enter closes the form with DialogResult OK.
 */
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Dialog showing a message text (the database update messages) with an OK button.
    /// </summary>
    public class FormSimpleMessage : Form
    {
        private readonly TextBox textBoxMessages = new TextBox();

        public FormSimpleMessage()
        {
            var buttonOk = new Button { Text = "OK", DialogResult = DialogResult.OK, Dock = DockStyle.Bottom };
            textBoxMessages.Multiline = true;
            textBoxMessages.ReadOnly = true;
            textBoxMessages.ScrollBars = ScrollBars.Vertical;
            textBoxMessages.Dock = DockStyle.Fill;
            Controls.Add(textBoxMessages);
            Controls.Add(buttonOk);
            AcceptButton = buttonOk;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(480, 240);
        }

        public void SetMessages(string messages)
        {
            // Replaces the whole text. The multi-line box shows line breaks only as "\r\n".
            textBoxMessages.Text = messages;
        }
    }
}
