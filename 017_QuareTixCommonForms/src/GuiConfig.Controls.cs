using System.Windows.Forms;

using Infragistics.Win.UltraWinTree;

namespace QuareTix.Common.Forms
{
    /// <summary>
    /// The part of <see cref="GuiConfig"/> that configures a single control: the programme font,
    /// the background of containers, and the handlers for combo boxes and trees.
    /// </summary>
    public partial class GuiConfig
    {
        /// <summary>
        /// Конфигурирует один контрол
        /// </summary>
        /// <param name="control">Контрол</param>
        public void ConfigureControl(Control control)
        {
            control.Font = this.AlsavexFont;

            if (control is Panel || control is GroupBox || control is UserControl || control is TabPage)
            {
                control.BackColor = this.BackGround;
            }

            // Removing first keeps a control that is configured twice from getting the handler twice.
            ComboBox comboBox = control as ComboBox;
            if (comboBox != null)
            {
                comboBox.DropDown -= OnComboBoxDropDown;
                comboBox.DropDown += OnComboBoxDropDown;
            }

            UltraTree tree = control as UltraTree;
            if (tree != null)
            {
                tree.AfterCollapse -= SelectRootNode;
                tree.AfterCollapse += SelectRootNode;
                tree.Resize -= OnTreeAutoResize;
                tree.Resize += OnTreeAutoResize;
            }
        }
    }
}
