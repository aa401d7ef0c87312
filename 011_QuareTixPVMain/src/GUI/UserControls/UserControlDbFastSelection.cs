/*
 * Shows a company list and a model list, bound to a DbFastselectionViewModel that the host must
 * set before calling Initialize. A user pick stores the chosen id in the view model and runs one
 * of its commands. After commands that can change the lists, the control rebinds both combo boxes
 * from the filtered lists and then reselects the stored ids. The view model can ask for that
 * reselection through the OnRefreshView command this control installs.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Serialization;
using QuareTix.PV.DB;

namespace QuareTix.PV.Main.GUI.UserControls
{
    public partial class UserControlDbFastSelection : UserControl, IDbEditView<DbFastselectionViewModel>
    {
        private Label labelModel;
        private Label labelCompany;
        private Panel panelGridLines;
        public PictureBox pictureBoxInfo;
        public Button buttonExtendedSelection;
        private Panel panelOnlyFavorites;
        private CheckBox checkBoxOnlyFavorites;
        private Infragistics.Win.FormattedLinkLabel.UltraFormattedLinkLabel ultraLinkLabelConfigureFavorites;
        private ToolTip toolTip;
        public ComboBox comboBoxCompany;
        public ComboBox comboBoxModel;
        public TableLayoutPanel tableLayoutPanelDbFastSelection;
        /// <summary>
        /// Set by the host through ViewModel. Every method here dereferences it, so Initialize and
        /// the event handlers fail while it is null.
        /// </summary>
        private DbFastselectionViewModel viewModel;

	    public UserControlDbFastSelection()
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
        }

        public void Initialize()
        {
            // Installed first so the view model can call back. A refresh only reselects the stored
            // ids and does not rebind the lists.
            ViewModel.OnRefreshView = new DelegateCommand(RefreshViewCommand);
            SetBindingsInCtrls();
            // Must follow the bindings: SelectedValue is matched through ValueMember, which is
            // only set once a list is bound.
            SetSelectedValues();
            SetCbOnlyFavorites();
            SetControlsVisible();
        }

        private void SetCbOnlyFavorites()
        {
            this.checkBoxOnlyFavorites.Checked = ViewModel.OnlyFavorites;
        }
        
        private void RefreshViewCommand()
        {
            SetSelectedValues();
        }

        private void SetSelectedValues()
        {
            this.comboBoxCompany.SelectedValue = ViewModel.SelectedDataset1Id;
            this.comboBoxModel.SelectedValue = ViewModel.SelectedDataset2Id;
        }

        /// <summary>
        /// Bindings für Listen
        /// </summary>
        public void SetBindingsInCtrls()
        {
            Filldataset1();
            Filldataset2();
        }
        /// <summary>
        /// Sichtbarkeit der Kontrollerlemente anpassen
        /// </summary>
        private void SetControlsVisible()
        {
            // Sets Enabled, not Visible: when the flag is false the checkbox stays on screen but
            // greyed out.
            this.checkBoxOnlyFavorites.Enabled = ViewModel.IsFavoritesSelectionVisible;
        }

        /// <summary>
        /// Hersteller -Liste fühlen
        /// </summary>
        private void Filldataset1()
        {
            // Clearing first drops the old list, so an empty filtered list leaves the combo box
            // unbound and blank rather than showing stale entries.
            this.comboBoxCompany.DataSource = null;
            if (ViewModel.FilteredDatasets1.Count == 0)
                return;

            this.comboBoxCompany.DataSource = new BindingSource(ViewModel.FilteredDatasets1, null);
            this.comboBoxCompany.DisplayMember = "Value";
            this.comboBoxCompany.ValueMember = "Key";
        }

        /// <summary>
        /// comboBoxModel mit Geräte-Daten füllen
        /// </summary>
        private void Filldataset2()
        {
            this.comboBoxModel.DataSource = null;
            if (ViewModel.FilteredDatasets2.Count == 0)
                return;
            // Entries show ProductOrTariffName and yield ProductOrTariffId as SelectedValue, which
            // the handlers cast straight to Guid.
            this.comboBoxModel.DataSource = new BindingSource(ViewModel.FilteredDatasets2, null);
            this.comboBoxModel.DisplayMember = "ProductOrTariffName";
            this.comboBoxModel.ValueMember = "ProductOrTariffId";
        }

        public DbFastselectionViewModel ViewModel
        {
            get { return viewModel; }
            set { viewModel = value; }
        }

        /// <summary>
        /// Wird aufgerufen, wenn sich ComboBox comboBoxCompany ändert
        /// </summary>
        private void combobox_datasets1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only user picks count. Changes raised while the combo box lacks focus, such as those
            // from rebinding or SetSelectedValues, are ignored here.
            if (!((Control)sender).Focused) return;

            // This goes through ToString and a Guid parse. Typed text that matches no maker, or
            // an empty list, leaves SelectedValue null, and nothing is taken.
            if (comboBoxCompany.SelectedValue == null) return;
            ViewModel.SelectedDataset1Id = new Guid(comboBoxCompany.SelectedValue.ToString());
            ViewModel.OnAvailableDatasets1Changed.Execute(null);

            // The model list is rebound after the company command, and whatever model the combo
            // box then selects becomes SelectedDataset2Id. No model command runs on this path.
            Filldataset2();
            if (this.comboBoxModel.SelectedValue == null)
                return;

            ViewModel.SelectedDataset2Id = (Guid)this.comboBoxModel.SelectedValue;
        }

        private void pictureBoxInfo_Click(object sender, EventArgs e)
        {
            ViewModel.OnShowEditor.Execute(null);
        }

        private void combobox_datasets2_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).Focused) return;
            if (this.comboBoxModel.SelectedValue == null) return;
            ViewModel.SelectedDataset2Id = (Guid)this.comboBoxModel.SelectedValue;
            ViewModel.OnAvailableDatsets2Changed.Execute(null);
        }


        private void buttonOnlyFavorites_Click(object sender, EventArgs e)
        {
            if (!((Control)sender).Focused) return;

            // A CheckBox raises Click after its Checked state has flipped, so this reads the new
            // value.
            ViewModel.OnlyFavorites = this.checkBoxOnlyFavorites.Checked;
            ViewModel.OnOnlyFavoritesChanged.Execute(null);
            // The favorites filter can change both lists, so both are rebound before the stored
            // ids are reselected.
            SetBindingsInCtrls();
            SetSelectedValues();
        }

        private void ultraExtendedSelectionButton_Click(object sender, EventArgs e)
        {
            ViewModel.OnShowExtendedSelection.Execute(null);
            // The command can change the lists, the selections, the favorites flag or its
            // availability. Every part of the view is therefore refreshed afterwards, in the same
            // order as Initialize.
            SetBindingsInCtrls();
            SetSelectedValues();
            SetCbOnlyFavorites();
            SetControlsVisible();
        }

        private void ultraLinkLabelConfigureFavorites_LinkClicked(object sender, Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs e)
        {
            // Same full refresh as after the extended selection, because editing favorites can
            // change the filtered lists.
            ViewModel.OnConfigureFavorites.Execute(null);
            SetBindingsInCtrls();
            SetSelectedValues();
            SetCbOnlyFavorites();
            SetControlsVisible();
        }

    }
}
