/*
 * Lets the user pick a country and then a location in it, bound to a MeteoFastSelectionViewModel
 * that the host sets before Initialize. A country pick stores its id, runs OnCountryChanged and
 * rebinds the location list. A location pick stores its id and runs OnLocationChanged. While a
 * handler runs it shows a wait cursor and disables the combo boxes, re-enabling them in finally
 * even on an early return. A refresh from the view model reselects the stored country and rebinds
 * the locations while the isViewInitialized flag holds back the commands.
 */
using System;
using System.Windows.Forms;
using System.Windows.Input;
using Infragistics.Win;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Serialization;
using QuareTix.PV.DB;

namespace QuareTix.PV.Main.GUI.UserControls
{
    public partial class UserControlMeteoFastSelection : UserControl, IDbEditView<MeteoFastSelectionViewModel>
    {
        /// <summary>
        /// Starts true. RefreshViewCommand clears it during its own updates, so the handlers still
        /// store ids but skip their commands.
        /// </summary>
        bool isViewInitialized = true;
        private TableLayoutPanel tableLayoutPanelDbFastSelection;
        private Label labelCountries;
        private Label labelLocations;
        private ComboBox comboboxCountries;
        private ComboBox comboboxLocations;
        private Panel pnlGrid;
        public Button buttonExtendedSelection;
        private MeteoFastSelectionViewModel viewModel;

        public MeteoFastSelectionViewModel ViewModel
        {
            get { return viewModel; }
            set { viewModel = value; }
        }

	    public UserControlMeteoFastSelection()
        {
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
        }

        private void SetCbCountries()
        {
            comboboxCountries.DataSource = null;
            if (ViewModel.Countries.Count == 0)
                return;

            this.comboboxCountries.DataSource = new BindingSource(ViewModel.Countries, null);
            this.comboboxCountries.DisplayMember = "Value";
            this.comboboxCountries.ValueMember = "Key";
            // Set after DataSource and ValueMember so the stored id can be matched to a list
            // entry. An id that is not in the list leaves no entry selected.
            this.comboboxCountries.SelectedValue = ViewModel.SelectedCountryId;
        }

        private void SetCbLocations()
        {
            comboboxLocations.DataSource = null;
            if (ViewModel.Locations.Count == 0)
                return;

            comboboxLocations.DataSource = new BindingSource(ViewModel.Locations, null);
            comboboxLocations.DisplayMember = "Value";
            comboboxLocations.ValueMember = "Key";
            comboboxLocations.SelectedValue = ViewModel.SelectedLoactionId;
        }

        public void Initialize()
        {
            ViewModel.OnRefreshView = new DelegateCommand(RefreshViewCommand);

            SetCbCountries();
            SetCbLocations();
        }

        private void ultraExtendedSelectionButton_Click(object sender, EventArgs e)
        {
            // No rebinding follows here, so any change to the lists has to reach the view through
            // OnRefreshView.
            ViewModel.OnShowExtendedSelection.Execute(null);
        }

        private void RefreshViewCommand()
        {
            isViewInitialized = false;
            // Only the country selection is updated here; the country list itself is not rebound.
            comboboxCountries.SelectedValue = ViewModel.SelectedCountryId;
            SetCbLocations();
            isViewInitialized = true;
        }

        private void comboBoxCountries_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Ignores changes the user did not make, such as those raised by SetCbCountries or
            // RefreshViewCommand while the box lacks focus.
            if (!((Control)sender).Focused) return;
            try
            {
                System.Windows.Forms.Cursor.Current = ProgramConfiguration.ColorsPV.Instance.GardazoWaitCursor;
                this.comboboxLocations.Enabled = false;
                // Returning here still runs finally, so the location box is re-enabled and the
                // cursor is reset.
                if (comboboxCountries.SelectedValue == null) return;
                ViewModel.SelectedCountryId = (Guid)comboboxCountries.SelectedValue;
                if (!isViewInitialized) return;
                ViewModel.OnCountryChanged.Execute(null);
                // Rebinds after the command so the location box shows what OnCountryChanged left
                // in Locations and reselects SelectedLoactionId.
                SetCbLocations();
            }
            finally
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                this.comboboxLocations.Enabled = true;
            }
        }

        private void comboBoxLocations_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!((Control)sender).Focused) return;
            try
            {
                System.Windows.Forms.Cursor.Current = ProgramConfiguration.ColorsPV.Instance.GardazoWaitCursor;
                // Both boxes stay disabled while the location command runs; finally re-enables
                // both of them.
                this.comboboxCountries.Enabled = false;
                this.comboboxLocations.Enabled = false;
                if (comboboxLocations.SelectedValue == null) return;
                ViewModel.SelectedLoactionId = (Guid)comboboxLocations.SelectedValue;
                if (!isViewInitialized) return;
                ViewModel.OnLocationChanged.Execute(null);
            }
            finally
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
                this.comboboxLocations.Enabled = true;
                this.comboboxCountries.Enabled = true;
            }
        }
    }
}
