using System.Windows.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Editor of a battery in the product database: the first tab holds the general data control,
    /// the second the battery's values from its view model; the active tab follows the view
    /// model's ActivePage (the tree of the edit form).
    /// </summary>
    public class UserControlBatterieEdit : UserControl, IDbEditView<DBBatterieViewModel>
    {
        private readonly TabControl tabControl = new TabControl { Dock = DockStyle.Fill };
        private readonly PropertyGrid propertyGrid = new PropertyGrid { Dock = DockStyle.Fill, ToolbarVisible = false };

        public UserControlBatterieEdit()
        {
            tabControl.TabPages.Add(new TabPage(Properties.Resources.RS_Basisdaten));
            var valuesPage = new TabPage(Properties.Resources.RS_Batterien);
            valuesPage.Controls.Add(propertyGrid);
            tabControl.TabPages.Add(valuesPage);
            Controls.Add(tabControl);
        }

        public DBBatterieViewModel ViewModel { get; set; }

        public void AddAllgemeineDatenUC(UserControl uc)
        {
            uc.Dock = DockStyle.Fill;
            tabControl.TabPages[0].Controls.Add(uc);
        }

        public void Initialize()
        {
            propertyGrid.SelectedObject = ViewModel;
            propertyGrid.Enabled = !ViewModel.ReadOnly;
            tabControl.DataBindings.Clear();
            tabControl.DataBindings.Add("SelectedIndex", ViewModel, "ActivePage", false, DataSourceUpdateMode.OnPropertyChanged);
        }
    }
}
