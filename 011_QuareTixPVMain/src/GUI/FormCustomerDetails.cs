/*
 * Edits the customer's fields and address in a dialog. Each edited value gets a caption label and
 * a text box in one row of a three-column table, and the pair is remembered in fields. The ZIP
 * search and the site button change only the text boxes and the country selection. Only WriteBack,
 * run by OK, copies every box into its value and sets the country and the composed address text.
 * Cancel leaves the customer and the address unchanged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Customer of the project (project data page): number, company, contact, phone, fax, mail and
    /// address, with ZIP look-up and taking over the site address. Written back on OK only.
    /// </summary>
    public class FormCustomerDetails : Form
    {
        private readonly CustomerData customer;
        private readonly AnschriftPresenter addressPresenter;
        private readonly Adresse site;
        private readonly TableLayoutPanel table;
        /// <summary>
        /// Holds each text box with the value it edits, in row order; WriteBack walks this list to
        /// copy the texts back.
        /// </summary>
        private readonly List<KeyValuePair<TextBox, ValueForGui<string>>> fields = new List<KeyValuePair<TextBox, ValueForGui<string>>>();
        private readonly ComboBox cboCountry;
        /// <summary>
        /// The address boxes are kept separately so that the ZIP search and the site copy can fill
        /// them.
        /// </summary>
        private TextBox txtRoad, txtZip, txtCity, txtState;

        public FormCustomerDetails(CustomerData customer, AnschriftPresenter addressPresenter, Adresse site)
        {
            this.customer = customer;
            this.addressPresenter = addressPresenter;
            this.site = site;
            Text = Resources.RS_Kunde;
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            table = new TableLayoutPanel { ColumnCount = 3, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(8) };
            // The address edited here is the presenter's Data, and WriteBack writes through that
            // same object.
            Adresse address = addressPresenter.Data;
            AddField(customer.Kundennummer);
            AddField(customer.Unternehmen);
            AddField(customer.Ansprechpartner);
            AddField(customer.Telefon);
            AddField(customer.Telefax);
            AddField(customer.Mail);
            txtRoad = AddField(address.RoadAndNumber);
            txtZip = AddField(address.ZIPCode);
            var btnZip = new Button { Text = Resources.RS_PlzSuche, AutoSize = true };
            btnZip.Click += OnZipSearch;
            // The search button goes into the third column of the row AddField has just filled.
            // AddField has already incremented RowCount, hence RowCount - 1.
            table.Controls.Add(btnZip, 2, table.RowCount - 1);
            txtCity = AddField(address.City);
            txtState = AddField(address.State);

            cboCountry = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 250 };
            List<ICountry> countries = addressPresenter.GetTranslatedCountries();
            // The country list is bound as the data source, and OnTakeSiteAddress casts DataSource
            // back to this list.
            cboCountry.DataSource = countries;
            cboCountry.DisplayMember = "Name";
            table.Controls.Add(new Label { Text = address.Country.Caption, AutoSize = true, Anchor = AnchorStyles.Left }, 0, table.RowCount);
            table.Controls.Add(cboCountry, 1, table.RowCount);
            table.RowCount++;
            // Selects the country whose IsoCode equals the stored country value. When none
            // matches, the first country of the list is selected.
            cboCountry.SelectedItem = countries.FirstOrDefault(c => c.IsoCode == address.Country.Value) ?? countries.FirstOrDefault();

            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Bottom };
            var btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, AutoSize = true };
            var btnOk = new Button { Text = Resources.RS_Ok, DialogResult = DialogResult.OK, AutoSize = true };
            // WriteBack runs on the click, before the dialog closes with OK. Enter clicks the
            // AcceptButton, so it writes back as well.
            btnOk.Click += (s, e) => WriteBack();
            var btnSite = new Button { Text = Resources.RS_StandortDerAnlage, AutoSize = true };
            btnSite.Click += OnTakeSiteAddress;
            buttons.Controls.AddRange(new Control[] { btnCancel, btnOk, btnSite });
            AcceptButton = btnOk;
            CancelButton = btnCancel;

            Controls.Add(table);
            Controls.Add(buttons);
            GuiConfig.Instance.ConfigureControls(this);
        }

        private TextBox AddField(ValueForGui<string> value)
        {
            // The box starts with the current value. The value itself changes only in WriteBack.
            var box = new TextBox { Text = value.Value, Width = 250 };
            table.Controls.Add(new Label { Text = value.Caption, AutoSize = true, Anchor = AnchorStyles.Left }, 0, table.RowCount);
            table.Controls.Add(box, 1, table.RowCount);
            table.RowCount++;
            fields.Add(new KeyValuePair<TextBox, ValueForGui<string>>(box, value));
            return box;
        }

        private void OnZipSearch(object sender, EventArgs e)
        {
            var country = cboCountry.SelectedItem as ICountry;
            if (country == null)
            {
                return;
            }
            string state, city;
            // The search uses the typed ZIP and both ISO codes of the selected country. City and
            // state are replaced only when the search returns non-empty text; otherwise the
            // existing entries stay.
            addressPresenter.Zipcodesearch(txtZip.Text, country.IsoCode2, country.IsoCode, out state, out city);
            if (!string.IsNullOrEmpty(city))
            {
                txtCity.Text = city;
            }
            if (!string.IsNullOrEmpty(state))
            {
                txtState.Text = state;
            }
        }

        private void OnTakeSiteAddress(object sender, EventArgs e)
        {
            txtRoad.Text = site.RoadAndNumber.Value;
            txtZip.Text = site.ZIPCode.Value;
            txtCity.Text = site.City.Value;
            txtState.Text = site.State.Value;
            // The site's country is looked up by IsoCode in the bound list. When it isn't in the
            // list, the current selection stays.
            var countries = (List<ICountry>)cboCountry.DataSource;
            var country = countries.FirstOrDefault(c => c.IsoCode == site.Country.Value);
            if (country != null)
            {
                cboCountry.SelectedItem = country;
            }
        }

        private void WriteBack()
        {
            foreach (var field in fields)
            {
                // Copies every box into its value, unchanged ones included.
                field.Value.Value = field.Key.Text;
            }
            var country = cboCountry.SelectedItem as ICountry;
            if (country != null)
            {
                addressPresenter.Data.Country.Value = country.IsoCode;
                // The address text is composed from the written-back data, the shown country name
                // and the ISO code. With no country selected, neither the country nor the address
                // text is updated.
                addressPresenter.Data.Anschrift.Value = addressPresenter.WriteAddressText(addressPresenter.Data, cboCountry.Text, country.IsoCode);
            }
        }
    }
}
