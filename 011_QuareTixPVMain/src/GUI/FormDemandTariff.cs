/*
 * Shows a demand tariff record for editing in a dialog. Initialize hides the technology and state
 * controls, then LoadViewModel copies the record into the controls: country and state lists come
 * from BasicTarifEditViewModel and utility companies from ViewModel. LockReadOnly then disables
 * editing when the record is read-only. Clicking Save copies the controls back into ViewModel, and
 * the button's OK DialogResult then closes the dialog. Both view models must be set before
 * Initialize runs.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Resources;
using QuareTix.Common.Forms;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Contracts;
using Infragistics.Win.UltraWinEditors;
using QuareTix.PV.Calculation;

namespace QuareTix.PV.Main.GUI
{
    public partial class FormDemandTariff : Form, IDbTarifEditView<DbDemandTarifEditViewModel>
    {
        /// <summary>
        /// Prefixed to each tariff unit label, for example the symbol + "/" + DemandTariffUnit.
        /// </summary>
        public string Currency;

        public FormDemandTariff()
        {
            InitializeComponent();

            // Read once here, so later changes to the culture do not change the labels.
            Currency = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;
            GuiConfig.Instance.ConfigureControls(this);
        }

        public AlsavexShowHelp OnShowHelp { get; set; }
        public DbDemandTarifEditViewModel ViewModel { get; set; }
        public DbBasicTarifEditViewModel BasicTarifEditViewModel { get; set; }

        public void LoadViewModel()
        {
            // With no ViewModel, every control stays unbound and keeps its designer defaults.
            if (ViewModel == null)
            {
                return;
            }

            // A BindingSource over a dictionary lists key/value pairs, which is why the names
            // shown are "Value" and the stored ids are "Key".
            cbo_Countryname.DataSource = new BindingSource(BasicTarifEditViewModel.CountryDict, null);
            cbo_Countryname.DisplayMember = "Value";
            cbo_Countryname.ValueMember = "Key";
            // This raises SelectedIndexChanged, which runs cbo_Country_TextUpdate. That handler
            // returns at once because the combo is not focused, so loading never writes back into
            // ViewModel.
            cbo_Countryname.SelectedValue = ViewModel.CountryId;

            FillUtilityCombobox();

            txt_Name.Text = ViewModel.Name;
            txt_City.Text = ViewModel.City_1;
            rbn_cost_private_costumer.Checked = (ViewModel.TypeOfCostumer == TypeOfCostumer.Residential);
            // Set as the opposite of the private button, so any customer type other than
            // Residential shows as business.
            rbn_cost_business_costumer.Checked = !rbn_cost_private_costumer.Checked;
            uNE_basic_tariff.Value = ViewModel.BaseTariff;
            label_costs_base.Text = Currency + "/" + Properties.Resources.RS_Monat;
            uNE_power_tariff.Value = ViewModel.EnergyTariff;
            label_costs_power.Text = Currency + "/" + ViewModel.EnergyTariffUnit;
            uNE_demand_tariff.Value = ViewModel.DemandTariff;
            label_costs_demand.Text = Currency + "/" + ViewModel.DemandTariffUnit;
            cb_valid_until_further_notice.Checked = ViewModel.IsAvailable;

            txt_UpdatedAt.Text = ViewModel.UpdatedAt.ToString();

            // The state list is bound even though Initialize hides it, so SaveViewModel can still
            // read StateId back.
            FillStatebox();
        }

        public void SaveViewModel()
        {
            // Each cast needs a selected item. A combobox with no selection yields null, and
            // unboxing null as Guid throws.
            ViewModel.CountryId = (Guid)cbo_Countryname.SelectedValue;
            ViewModel.StateId = (Guid)cbo_Statename.SelectedValue;
            ViewModel.UtilityCompanyId = (Guid)cbo_utility_company.SelectedValue;
            ViewModel.City_1 = txt_City.Text;
            ViewModel.Name = txt_Name.Text;
            ViewModel.IsAvailable = cb_valid_until_further_notice.Checked;

            // If neither button or both buttons are checked, TypeOfCostumer keeps its loaded
            // value.
            if (rbn_cost_private_costumer.Checked == false && rbn_cost_business_costumer.Checked == true)
            {
                ViewModel.TypeOfCostumer = TypeOfCostumer.Commercial;
            }
            else if (rbn_cost_private_costumer.Checked == true && rbn_cost_business_costumer.Checked == false)
            {
                ViewModel.TypeOfCostumer = TypeOfCostumer.Residential;
            }

            // The editors use NumericType.Double, so Value unboxes as double.
            ViewModel.BaseTariff = (double)uNE_basic_tariff.Value;
            ViewModel.EnergyTariff = (double)uNE_power_tariff.Value;
            ViewModel.DemandTariff = (double)uNE_demand_tariff.Value;
        }

        public void Initialize()
        {
            label_technology.Visible = false;
            cbo_Statename.Visible = false;
            btn_edit_RecTechnology.Visible = false;

            LoadViewModel();

            LockReadOnly();
        }

        private void FillStatebox()
        {
            cbo_Statename.DataSource = new BindingSource(BasicTarifEditViewModel.StateDict, null);
            cbo_Statename.DisplayMember = "Value";
            cbo_Statename.ValueMember = "Key";
            cbo_Statename.SelectedValue = ViewModel.StateId;
        }

        private void FillUtilityCombobox()
        {
            // Cleared first so that a null or empty dictionary leaves the combo empty instead of
            // showing the previous list.
            cbo_utility_company.DataSource = null;
            if (ViewModel.UtilityCompanyDict != null && ViewModel.UtilityCompanyDict.Count > 0)
            {
                cbo_utility_company.DataSource = new BindingSource(ViewModel.UtilityCompanyDict, null);
                cbo_utility_company.DisplayMember = "Value";
                cbo_utility_company.ValueMember = "Key";
                cbo_utility_company.SelectedValue = ViewModel.UtilityCompanyId;
                cbo_utility_company.Refresh();
            }
        }

        private void LockReadOnly()
        {
            // Disabling the content grid also disables every control inside it.
            grd_content.Enabled = !ViewModel.IsReadOnly;

            if (ViewModel.IsReadOnly)
            {
                btn_cancel.Text = Properties.Resources.RS_Schliessen;
                // Moves Cancel and Help into the space left by the hidden Save button.
                btn_cancel.Location = new Point(222, btn_cancel.Location.Y);
                btn_cancel.Enabled = true;
                btn_help.Location = new Point(500, btn_help.Location.Y);
                btn_Save.Visible = false;
            }
        }

        private void FormElectricalTariffs_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }

        private void ShowHelp()
        {
            // If no callback is set, F1 and the help button do nothing.
            if (OnShowHelp != null)
            {
                OnShowHelp(this);
            }
        }

        private void btn_help_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }

        private void btn_edit_RecTechnology_Click(object sender, EventArgs e)
        {
            // This handler is wired to the utility-company edit button. After the command runs,
            // the list is rebuilt so changes made by the command appear, and the selection is
            // restored from ViewModel.UtilityCompanyId.
            ViewModel.OnEditUtilityCompany.Execute(null);
            FillUtilityCombobox();
        }

        private void btn_Save_Click(object sender, EventArgs e)
        {
            SaveViewModel();
        }

        private void cbo_Country_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cbo_Countryname.SelectedIndex == -1)
            {
            }
        }

        private void cbo_Country_TextUpdate(object sender, EventArgs e)
        {
            // Only a user's choice in a focused combo updates ViewModel; selection changes made in
            // code are ignored.
            if (!(sender as Control).Focused) return;

            ViewModel.CountryId = (Guid)cbo_Countryname.SelectedValue;
            ViewModel.CountryName = cbo_Countryname.Text;
        }
    }
}
