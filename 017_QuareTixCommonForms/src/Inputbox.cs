/*
 * Shows a modal dialog that asks the user for one line of text, with a title, a description label
 * and an optional starting value. ShowDlg builds the form, waits for OK or Cancel, and returns the
 * button result together with the text-box contents. The text is returned even when the user
 * cancels.
 */
using System.Windows.Forms;

namespace QuareTix.Common.Forms
{
    public partial class Inputbox : Form
    {
        public Inputbox()
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls( this );

            tableLayoutPanel1.BackColor = GuiConfig.Instance.BackGround;
        }

        public static InputboxResult ShowDlg( string promptText, string title, string description )
        {
            InputboxResult result = new InputboxResult();
            Inputbox dlg = new Inputbox { PromptText = promptText, Text = title, Description = description };
            result.DialogResult = dlg.ShowDialog();
            // The text is read before Dispose, while the form and its text box still exist.
            result.Text = dlg.PromptText;
            dlg.Dispose();

            return result;
        }

        public string PromptText
        {
            get
            {
                string sPrt = inputboxPromptTextBox.Text;
                return sPrt;
            }
            set
            {
                inputboxPromptTextBox.Text = value;
            }
        }

        public string Description
        {
            set
            {
                inputboxDescriptionLabel.Text = value;
            }
        }
    }
}
