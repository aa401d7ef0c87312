/*
 * Builds the name-entry dialog whose Id property OnClick reads.
 */
using System.Windows.Forms;

namespace QuareTix.PV.Extension.DorraVel
{
    public partial class FormPwdInput : Form, IFormPwdInput
    {
        public FormPwdInput()
        {
            InitializeComponent();
        }

        
    }
}
