/*
 * Edits one production tariff in a modal dialog. The dialog has header fields (country, city,
 * name, installation type, validity date, payout years, zoning, availability) and three grids of
 * range rows for the feed-in, consumption and generation tariffs. Initialize copies the
 * ProductionTariffViewModel into the controls, then locks them when the view model is read-only.
 * Each grid is bound to a new BindingList holding its tariff's RangeValues sorted by Key; the add
 * and remove buttons change those lists directly and then refresh which remove buttons are
 * enabled. Saving writes the header and the three lists back to the view model, unless every grid
 * is empty, in which case the dialog stays open. Key presses in grid cells are filtered by column
 * through a handler attached to each editing control as it appears.
 */
namespace QuareTix.PV.Main.GUI
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Linq;
    using System.Windows.Forms;

    using QuareTix.Common;
    using QuareTix.Common.Forms;
    using QuareTix.PV.Contracts;
    using QuareTix.PV.ViewModels;

    /// <summary>
    /// Implements the tariff edit view for ProductionTariffViewModel. Callers must set ViewModel
    /// and BasicTarifEditViewModel before calling Initialize. LoadViewModel reads the country list
    /// from BasicTarifEditViewModel, and ApplyUserRights and DataGridHinzufuegenActive read
    /// IsReadOnly from ViewModel without a null check of their own.
    /// </summary>
    public class FormProductionTariff : Form, IDbTarifEditView<ProductionTariffViewModel>
    {
        /// <summary>
        /// Source and target of every value on the form. LoadViewModel returns early while it is
        /// null. SaveViewModel writes the header fields into it and replaces the RangeValues of its
        /// FeedInTariff, ConsumptionTariff and GenerationTariff.
        /// </summary>
        public ProductionTariffViewModel ViewModel { get; set; }

        /// <summary>
        /// Supplies CountryDict for the country combo box. Each entry's Value is the visible text,
        /// and its Key is the selected value that SaveViewModel unboxes into CountryId.
        /// </summary>
        public DbBasicTarifEditViewModel BasicTarifEditViewModel { get; set; }

        /// <summary>
        /// Help callback invoked by OnHilfeClicked with this form as argument. Both the help button
        /// and the F1 HelpRequested event reach it, and nothing happens while it is null.
        /// </summary>
        public AlsavexShowHelp OnShowHelp { get; set; }

        /// <summary>
        /// Column index of the cell whose editor was most recently shown, taken from the grid in
        /// DataGrid_EditingControlShowing. DataGrid_KeyPress uses it to choose between the
        /// whole-number rule for index 2 and the decimal rule for every other column.
        /// </summary>
        public int currentColumnEdited { get; set; }

        /// <summary>
        /// Starts false in the constructor and becomes true on each cell click in any of the three
        /// grids; DataGrid_CellClick is the only place in this file that sets it to true.
        /// </summary>
        public bool isCurrentlyCellEditing { get; set; }

        /// <summary>
        /// Currency symbol of the culture that is current when the form is constructed.
        /// DisplayValuesinDataGridView puts it into the tariff column header, so a later culture
        /// change does not affect forms already built.
        /// </summary>
        public string Currency;

        #region " Windows Form Konstruktor "

        public FormProductionTariff ( )
        {
            // Read before InitializeComponent and long before LoadViewModel binds the grids, so
            // the symbol is ready when the tariff headers are formatted.
            Currency = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;

            // Verweise auf die Systembibliothek für die Windows Forms-Gestaltung
            InitializeComponent ( );

            // Starts cleared; DataGrid_CellClick sets it again on each cell click.
            isCurrentlyCellEditing = false;

            // DataError zuweisen
            DataGridViewDataErrorEventHandler errorEvent = new DataGridViewDataErrorEventHandler ( this.EventHandlerDataError );
            // One delegate instance is shared by all three grids, so a bad value in any of them
            // goes through EventHandlerDataError and shows the same message box.
            dataGridViewFeedIn.DataError += errorEvent;
            dataGridViewConsumption.DataError += errorEvent;
            dataGridViewGeneration.DataError += errorEvent;

            // Runs after InitializeComponent, so GuiConfig.Instance.ConfigureControls receives the
            // form with every control already created and placed in its container.
            GuiConfig.Instance.ConfigureControls ( this );

            // Tooltips are attached last, once the buttons exist.
            ToolTipAdd ( );
        }

// ReSharper disable InconsistentNaming
        private void ToolTipAdd ( )
        {
            // One ToolTip component holds every hint set below. The three add buttons share the
            // same resource text, and the feed-in remove button gets a second text.
            var ttc = new ToolTip ( );
            ttc.SetToolTip ( this.buttonAddFeedIn , Properties.Resources.RS_Zeile_hinzufuegen );
            ttc.SetToolTip ( buttonAddConsumption , Properties.Resources.RS_Zeile_hinzufuegen );
            ttc.SetToolTip ( buttonAddGeneration , Properties.Resources.RS_Zeile_hinzufuegen );
            ttc.SetToolTip ( buttonRemoveFeedIn , Properties.Resources.RS_ZeileLoeschen );
        }

        /// <summary>
        /// When IsReadOnly is true, every header input is disabled, the three grids are made
        /// read-only, the cancel button is relabelled as a close button, and save is hidden. The
        /// remove buttons are not touched here; DataGridHinzufuegenActive keeps them disabled
        /// whenever IsReadOnly is true. When the tariff is editable, each grid is handed to
        /// GuiConfig.ConfigForEdit instead.
        /// </summary>
        private void ApplyUserRights ( )
        {
            if ( this.ViewModel.IsReadOnly )
            {
                this.comboBoxCountry.Enabled = false;
                this.textBoxCity.Enabled = false;
                this.comboBoxGroup.Enabled = false;
                this.textBoxInstallationType.Enabled = false;
                this.textBoxName.Enabled = false;
                this.dateTimeValidFrom.Enabled = false;
                this.numericPayoutDuration.Enabled = false;
                this.panelZoning.Enabled = false;
                this.buttonAddFeedIn.Enabled = false;
                this.buttonAddConsumption.Enabled = false;
                this.buttonAddGeneration.Enabled = false;
                this.dataGridViewFeedIn.ReadOnly = true;
                this.dataGridViewConsumption.ReadOnly = true;
                this.dataGridViewGeneration.ReadOnly = true;
                this.checkBoxAvailable.Enabled = false;
                this.textBoxUpdatedAt.Enabled = false;

                // The cancel button keeps DialogResult.Cancel from the designer, so under its new
                // text it still closes the dialog without saving.
                this.buttonCancel.Text = Properties.Resources.RS_Schliessen;
                this.buttonCancel.Enabled = true;
                // Only the x coordinates change: cancel moves to 500 and help to 1050, each
                // keeping its current y, so both stay on the same button row.
                this.buttonCancel.Location = new Point ( 500 , this.buttonCancel.Location.Y );
                this.buttonHelp.Location = new Point ( 1050 , buttonHelp.Location.Y );

                // buttonSave_Click is the only caller of SaveViewModel in this form, so hiding
                // save leaves this form no way to write the view model.
                this.buttonSave.Visible = false;
                this.dataGridViewFeedIn.ReadOnly = true;
            }
            else
            {
                // Edit configuration is applied to the grids only when the user may change them.
                GuiConfig.Instance.ConfigForEdit ( this.dataGridViewConsumption );
                GuiConfig.Instance.ConfigForEdit ( this.dataGridViewFeedIn );
                GuiConfig.Instance.ConfigForEdit ( this.dataGridViewGeneration );
            }
        }

        /// <summary>
        /// Entry point once both view model properties are set. Values are loaded first, so the
        /// read-only rules are applied to controls that already show the tariff.
        /// </summary>
        public void Initialize ( )
        {
            LoadViewModel ( );
            ApplyUserRights ( ); // auslesen der Nutzerrechte
        }

        /// <summary>
        /// Fills every control from ViewModel. The country combo box is bound before its selection
        /// is set. The header fields are copied one by one, each grid is bound to a sorted
        /// BindingList of its tariff's rows, and the expense radio buttons are set from the
        /// consumption tariff. Finally the remove buttons are refreshed to match the loaded row
        /// counts.
        /// </summary>
        public void LoadViewModel ( )
        {
            // Without a view model the controls keep their designer defaults, for example the
            // preset value of the validity date editor.
            if ( this.ViewModel == null )
                return;

            // The combo box is bound through a BindingSource over CountryDict. DisplayMember and
            // ValueMember are set before SelectedValue, so the assigned CountryId is matched
            // against the Key of each entry rather than against the entry itself.
            this.comboBoxCountry.DataSource = new BindingSource ( this.BasicTarifEditViewModel.CountryDict , null );
            this.comboBoxCountry.DisplayMember = "Value";
            this.comboBoxCountry.ValueMember = "Key";

            this.comboBoxCountry.SelectedValue = this.ViewModel.CountryId;
            this.comboBoxCountry.Refresh ( );
            this.textBoxName.Text = this.ViewModel.Name;

            this.textBoxCity.Text = this.ViewModel.City;
            this.textBoxInstallationType.Text = this.ViewModel.InstallationType;
            // The integer PayoutDuration is written as text into the numeric editor, whose
            // designer range is 1 to 99.
            this.numericPayoutDuration.Text = this.ViewModel.PayoutDuration.ToString ( );

            this.dateTimeValidFrom.Value = this.ViewModel.ValidFrom;

            // The two zoning radio buttons are set as a pair from one boolean: NoZoning always
            // gets the negation of what Zoning has just received.
            this.radioButtonZoning.Checked = this.ViewModel.Zoning;
            this.radioButtonNoZoning.Checked = !this.radioButtonZoning.Checked;

            this.checkBoxAvailable.Checked = this.ViewModel.IsAvailable;

            // UpdatedAt is shown as text in the current culture's format. The box is read-only,
            // and SaveViewModel never writes it back.
            this.textBoxUpdatedAt.Text = this.ViewModel.UpdatedAt.ToString ( );

            // All three grids are filled with their range column visible, since each call passes
            // true for displayRanges.
            DisplayValuesinDataGridView ( this.dataGridViewFeedIn , this.ViewModel.FeedInTariff , true );
            DisplayValuesinDataGridView ( this.dataGridViewConsumption , ViewModel.ConsumptionTariff , true );
            DisplayValuesinDataGridView ( this.dataGridViewGeneration , ViewModel.GenerationTariff , true );
            // The expense choice exists only on the consumption tariff, so only ConsumptionTariff
            // drives the two expense radio buttons.
            DisplayEigenverbrauchsart ( ViewModel.ConsumptionTariff );

            // Runs after the grids are bound so the remove buttons reflect the loaded rows; for
            // example, a tariff with no consumption rows starts with the consumption remove button
            // disabled.
            DataGridHinzufuegenActive();
        }

        /// <summary>
        /// Writes the header controls and all three grids back to ViewModel, but only when at least
        /// one grid has a row. Otherwise DialogResult is reset to None. buttonSave carries
        /// DialogResult.OK, and WinForms assigns that to the form before running this Click
        /// handler; resetting it here keeps the modal dialog open instead of closing it with an
        /// unsaved result.
        /// </summary>
        public void SaveViewModel ( )
        {
            if (HasTariffRows())
            {
                // SelectedValue is unboxed to Guid, so a country must be selected at the moment of
                // saving.
                ViewModel.CountryId = (Guid) comboBoxCountry.SelectedValue;
                ViewModel.Name = textBoxName.Text;
                // Reads the editor's DateTime property, while LoadViewModel wrote its Value
                // property.
                ViewModel.ValidFrom = dateTimeValidFrom.DateTime;
                ViewModel.Zoning = radioButtonZoning.Checked;
                // The editor's numeric Value is converted with the ToInt extension. The designer
                // limits the editor to 1 through 99.
                ViewModel.PayoutDuration = numericPayoutDuration.Value.ToInt ();
                ViewModel.City = textBoxCity.Text;
                ViewModel.InstallationType = textBoxInstallationType.Text;
                ViewModel.IsAvailable = checkBoxAvailable.Checked;

                // Each call replaces one tariff's RangeValues with the rows currently in the
                // matching grid. The rows keep grid order and are not re-sorted by Key.
                SaveTariff (dataGridViewFeedIn , ViewModel.FeedInTariff );
                SaveTariff (dataGridViewConsumption , ViewModel.ConsumptionTariff );
                SaveTariff (dataGridViewGeneration , ViewModel.GenerationTariff );
                // Written after the range lists. Only the expense radio button is read; it shares
                // panelConsumptionKind with radioButtonNoExpense, and DisplayEigenverbrauchsart
                // set the two as opposites.
                ViewModel.ConsumptionTariff.IsExpense = radioButtonExpense.Checked;
            }
            else
            {
                this.DialogResult = DialogResult.None;
            }
        }

        /// <summary>
        /// The grid's DataSource is the BindingList created in DisplayValuesinDataGridView, so it
        /// already reflects every cell edit, added row and removed row. RangeValues is cleared and
        /// refilled from it, so removed rows disappear from the tariff and no row is added twice.
        /// Example: rows with Key 0 and 1 on load, a row with Key 2 added and the Key 0 row
        /// removed, leaves Key 1 and 2 in the tariff.
        /// </summary>
        public void SaveTariff ( DataGridView dataGridView , TariffVm tariff )
        {
            var list = dataGridView.DataSource as BindingList<ProductionTariffRangeValues>;
            tariff.RangeValues.Clear ( );
            foreach ( var item in list )
            {
                tariff.RangeValues.Add ( item );
            }
        }

        /// <summary>
        /// Shared target of the help button and F1, so both paths behave the same way.
        /// </summary>
        void OnHilfeClicked ( )
        {
            if ( this.OnShowHelp != null )
                this.OnShowHelp ( this );
        }

        /// <summary>
        /// Wired to the form's HelpRequested event in InitializeComponent, so pressing F1 anywhere
        /// on the form opens help.
        /// </summary>
        void FormeigenesProduktionstariffs_HelpRequested ( object sender , HelpEventArgs hlpevent )
        {
            OnHilfeClicked ( );
        }

        /// <summary>
        /// Binds a grid to a new BindingList holding the tariff's RangeValues ordered by Key, so
        /// Keys stored as 2, 0, 1 show as rows 0, 1, 2. Headers and DataPropertyName are set before
        /// DataSource so each designer column binds to its property: index 0 Range, 1
        /// PayoutPerKwhValue, 2 UpperValueFormatted, 3 Key. The Key column is hidden, and the third
        /// column is visible only when displayRanges is true.
        /// </summary>
        public void DisplayValuesinDataGridView ( DataGridView dataGridView , TariffVm tariff , bool displayRanges )
        {
            BindingList<ProductionTariffRangeValues> a2 = new BindingList<ProductionTariffRangeValues>();

            // LINQ OrderBy is stable, so rows that share a Key keep their original relative order.
            foreach ( var item in tariff.RangeValues.OrderBy ( x => x.Key ) )
            {
                a2.Add ( item );
            }

            // Header 0 formats the RS_AbLeistung resource with the kWp unit text. Header 1 formats
            // RS_Tarif_Euro_kWh with the currency symbol captured in the constructor.
            dataGridView.Columns [ 0 ].HeaderText = System.String.Format( Properties.Resources.RS_AbLeistung , Properties.Resources.RS_kWp );
            dataGridView.Columns [ 1 ].HeaderText = System.String.Format(Properties.Resources.RS_Tarif_Euro_kWh, this.Currency);

            dataGridView.Columns [ 0 ].DataPropertyName = "Range";
            dataGridView.Columns [ 1 ].DataPropertyName = "PayoutPerKwhValue";
            dataGridView.Columns [ 2 ].DataPropertyName = "UpperValueFormatted";
            // The column indexes assigned here rely on the column order that InitializeComponent
            // adds to each grid.
            dataGridView.Columns [ 3 ].DataPropertyName = "Key";

            // Key stays bound but hidden. ProdTariffAddZeileDGV reads the next Key from the bound
            // list, not from this column.
            dataGridView.Columns [ 3 ].Visible = false;
            dataGridView.Columns [ 2 ].Visible = displayRanges;

            // Set last, so the columns are already mapped when the rows appear. SaveTariff and
            // ProdTariffAddZeileDGV later cast this same DataSource back to BindingList.
            dataGridView.DataSource = a2;
        }

        /// <summary>
        /// Both radio buttons are set explicitly from IsExpense, so exactly one of them is checked
        /// regardless of its designer state.
        /// </summary>
        public void DisplayEigenverbrauchsart ( TariffVm tariff )
        {
            radioButtonNoExpense.Checked = ! tariff.IsExpense;
            radioButtonExpense.Checked = tariff.IsExpense;
        }

        /// <summary>
        /// True when any of the three grids holds at least one row. With AllowUserToAddRows off in
        /// the designer, Rows.Count equals the bound item count. Example: feed-in 0, consumption 2
        /// and generation 0 rows gives true; zero rows in all three gives false.
        /// </summary>
        bool HasTariffRows ( )
        {
            if ( dataGridViewFeedIn.Rows.Count == 0 && dataGridViewConsumption.Rows.Count == 0 && dataGridViewGeneration.Rows.Count == 0 )
            {
                return false;
            }

            return true;
        }

        private void buttonSave_Click ( object sender , EventArgs e )
        {
            // Save carries DialogResult.OK, so the dialog closes after this returns unless
            // SaveViewModel has reset DialogResult to None.
            SaveViewModel ( );
        }

        private void buttonHelp_Click ( object sender , EventArgs e )
        {
            OnHilfeClicked ( );
        }

        /// <summary>
        /// Shared CellClick handler for all three grids. SendKeys.Send does not wait for the
        /// keystroke to be processed, so the Escape arrives at the focused control after this
        /// handler has returned. Only then is the flag set.
        /// </summary>
        private void DataGrid_CellClick ( object sender , DataGridViewCellEventArgs e )
        {
            // Sendet Escpae um Bearbeitungsmodus in der Spalte zu verlassen.
            SendKeys.Send( "{ESC}" );
            isCurrentlyCellEditing = true;
        }

        private void buttonAddFeedIn_Click ( object sender , EventArgs e )
        {
            // Fügt der dataGridViewFeedIn eine Zeile hinzu
            ProdTariffAddZeileDGV( dataGridViewFeedIn );
            // Refreshed here even though ProdTariffAddZeileDGV refreshes after adding. This keeps
            // the remove buttons right when the add was skipped because the last row was still
            // blank.
            DataGridHinzufuegenActive();
        }

        /// <summary>
        /// Same flow as the feed-in add button, applied to the generation grid and its remove
        /// button.
        /// </summary>
        private void buttonAddGeneration_Click ( object sender , EventArgs e )
        {
            // Fügt der dataGridViewGeneration eine Zeile hinzu
            ProdTariffAddZeileDGV( dataGridViewGeneration );
            DataGridHinzufuegenActive();
        }

        /// <summary>
        /// Same flow as the feed-in add button, applied to the consumption grid.
        /// </summary>
        private void buttonAddConsumption_Click ( object sender , EventArgs e )
        {
            // Fügt der dataGridViewConsumption eine Zeile hinzu
            ProdTariffAddZeileDGV( dataGridViewConsumption );
            DataGridHinzufuegenActive();
        }

        /// <summary>
        /// Removing a row from a data-bound grid also removes its item from the underlying
        /// BindingList, so SaveTariff no longer writes it back. The button is enabled only while
        /// the grid has rows and the tariff is editable.
        /// </summary>
        private void buttonRemoveFeedIn_Click ( object sender , EventArgs e )
        {
            // Löscht die aktuell markierte Zeile in dataGridViewFeedIn
            this.dataGridViewFeedIn.Rows.Remove( this.dataGridViewFeedIn.CurrentRow );
            // Removing the last remaining row disables this button again.
            DataGridHinzufuegenActive();
        }

        /// <summary>
        /// Same removal as for feed-in, applied to the generation grid; its BindingList shrinks by
        /// one item.
        /// </summary>
        private void buttonRemoveGeneration_Click ( object sender , EventArgs e )
        {
            // Löscht die aktuell markierte Zeile in dataGridViewGeneration
            this.dataGridViewGeneration.Rows.Remove( this.dataGridViewGeneration.CurrentRow );
            DataGridHinzufuegenActive();
        }

        /// <summary>
        /// Same removal as for feed-in, applied to the consumption grid; its BindingList shrinks by
        /// one item.
        /// </summary>
        private void buttonRemoveConsumption_Click ( object sender , EventArgs e )
        {
            // Löscht die aktuell markierte Zeile in dataGridViewConsumption
            this.dataGridViewConsumption.Rows.Remove( this.dataGridViewConsumption.CurrentRow );
            DataGridHinzufuegenActive();
        }

        void DataGridHinzufuegenActive ( )
        {
            // Aktivieren bzw. Deaktivieren der Entfernen Buttons für die DataGridView-Objekte
            this.buttonRemoveFeedIn.Enabled = this.dataGridViewFeedIn.Rows.Count > 0 && ! this.ViewModel.IsReadOnly;
            // Each remove button is enabled exactly when its grid has at least one row and
            // IsReadOnly is false, so for a read-only tariff all three stay disabled whatever the
            // row counts. Example: an editable tariff with 3 feed-in rows and 0 consumption rows
            // enables feed-in remove and disables consumption remove.
            this.buttonRemoveConsumption.Enabled = this.dataGridViewConsumption.Rows.Count > 0 && !this.ViewModel.IsReadOnly;
            this.buttonRemoveGeneration.Enabled = this.dataGridViewGeneration.Rows.Count > 0 && !this.ViewModel.IsReadOnly;
        }

        /// <summary>
        /// Adds a new range row to the grid's bound list unless the last row is still an untouched
        /// default. In either case it then opens the tariff cell of the last row for editing. The
        /// new row's Key and Range continue from the previous row, and the starting Range depends
        /// on which grid is being filled.
        /// </summary>
        void ProdTariffAddZeileDGV ( DataGridView dg )
        {
            string sName = dg.Name;

            //Wir machen nur Sachen reinzusetzen wenn die Zeile nicht schon existiert.
            var bindingList = dg.DataSource as BindingList<ProductionTariffRangeValues>;

            // A row is added when the list is empty, or when the last row matches neither default
            // pattern: Range 0, Key 0 and Value 0, or Range 100, Key 0 and Value 0. These Range
            // values are the two that device assigns to a first row with Key 0. Example: a last
            // row of Range 0, Key 0, Value 0 adds nothing; Range 0, Key 0, Value 0.08 adds a row.
            if ( bindingList.Count == 0 || ((bindingList.Last ( ).Range != 0.0
                                            || bindingList.Last ( ).Key != 0.0
                                            || bindingList.Last ( ).Value != 00.0)
                                            && (bindingList.Last ( ).Range != 100.0
                                                || bindingList.Last ( ).Key != 0.0
                                                || bindingList.Last ( ).Value != 0.0
                )))
            {
                // The new item gets only Key and Range here. All its other properties keep
                // whatever defaults the type gives them.
                var testobject = new ProductionTariffRangeValues();
                // Range of a first row, and of any row after one whose Range is 100 or more. It is
                // 0 when the grid's Name equals the text of the RS_EEGVergTariP resource, and 100
                // otherwise.
                var device = sName == Properties.Resources.RS_EEGVergTariP ? 0 : 100;
                // Example: an empty list gives Key 0; a last row with Key 3 gives Key 4.
                testobject.Key = bindingList.Count == 0 ? 0 : bindingList [ bindingList.Count - 1 ].Key + 1;
                // Example: a last Range of 40 gives 41, and 99.5 gives 100.5; a last Range of 100
                // or 120 falls back to device.
                testobject.Range = bindingList.Count > 0 && bindingList [ bindingList.Count - 1 ].Range < 100
                                       ? bindingList [ bindingList.Count - 1 ].Range + 1
                                       : device;
                // Adding to the BindingList raises its change notification, so the bound grid
                // shows the new row at once.
                bindingList.Add ( testobject );
                DataGridHinzufuegenActive();
            }

            // Runs whether or not a row was added, so pressing add while the last row is still
            // blank only moves the editor to that row.
            SelectLastRowForEdit( dg );
        }

        /// <summary>
        /// Makes the tariff cell (column 1) of the last row current and opens its editor with the
        /// text selected. Called from ProdTariffAddZeileDGV, where the list has at least one row at
        /// this point: an empty list always receives a row first. With the designer's
        /// AllowUserToAddRows off, the last row is a real item and not a placeholder.
        /// </summary>
        void SelectLastRowForEdit ( DataGridView dg )
        {

            var a5C = dg.Rows[dg.Rows.Count - 1].Cells[1];
            dg.CurrentCell = a5C;
            dg.BeginEdit(true);
        }

// ReSharper disable InconsistentNaming
        private void DataGrid_EditingControlShowing ( object sender , DataGridViewEditingControlShowingEventArgs e )
// ReSharper restore InconsistentNaming
        {
            // Records which column is now being edited. The DataGridView reuses its editing
            // control for later cells, so the KeyPress handler is detached before it is attached.
            // This leaves exactly one subscription; without the detach, each new edit would add
            // another and the filter would run several times per key.
            this.currentColumnEdited = (sender as DataGridView).CurrentCellAddress.X;
            e.Control.KeyPress -= new KeyPressEventHandler(DataGrid_KeyPress);
            e.Control.KeyPress += new KeyPressEventHandler(DataGrid_KeyPress);
        }

        /// <summary>
        /// Filters typed characters in the grid cell editors. Column 2 accepts digits and control
        /// keys only, and rejects a digit that would push a short value above 100. Every other
        /// column accepts digits, control keys, '.' and ','. The sender is expected to be the
        /// TextBox editing control hooked up in DataGrid_EditingControlShowing.
        /// </summary>
        private void DataGrid_KeyPress ( object sender , KeyPressEventArgs e )
        {
            // Index 2 is the column bound to UpperValueFormatted in DisplayValuesinDataGridView,
            // and the designer limits it to 3 characters in each grid.
            if (currentColumnEdited == 2) // Range Spalte
            {
                string laskdf = string.Empty;
                string afh = (sender as TextBox).Text;

                // Digits are checked against the resulting value; the other branches handle
                // control keys and reject everything else.
                if (Char.IsDigit(e.KeyChar))
                {
                    // Wenn das Feld markiert ist, dann einfach nur nummern schreiben zulassen
                    if ((sender as TextBox).Text.Length > 0 && (sender as TextBox).SelectionLength > 0)
                    {
                        // With text selected, the typed digit replaces the selection, so the
                        // result cannot be predicted from the current text. The key is let through
                        // without the range test.
                        e.Handled = false;
                    }
                    else
                    {
                        // The loop copies the editor text character by character, giving the same
                        // string as afh. The typed key is then appended to form the value the
                        // field would hold.
                        foreach (char c in afh)
                        {
                            laskdf += c;
                        }

                        var number = laskdf + e.KeyChar;

                        // Wenn 100 drin steht, dann muss die 0 ausgeschaltet werden
                        var floatNumber = number.ToFloat();
                        // Example: text 10 and key 5 give 105, which is above 100 with length 3,
                        // so the key is blocked. Text 10 and key 0 give 100, which is not above
                        // 100, so it passes. A candidate of four or more characters is not blocked
                        // by this test.
                        if (floatNumber > 100 && number.Length < 4)
                        {
                            e.Handled = true;
                        }
                        else
                        {
                            e.Handled = false;
                        }
                    }
                }
                else if (Char.IsControl(e.KeyChar))
                {
                    // Control characters such as Backspace pass, so the user can still delete in
                    // this column.
                    e.Handled = false;
                }
                else
                {
                    // Any other character, including '.' and ',', is refused in this column, so
                    // only whole numbers can be typed.
                    e.Handled = true;
                }
            }
            else
            {
                // Characters other than digits, control keys, '.' and ',' are dropped. A '.' is
                // also refused when the text already holds a '.', and a ',' when it already holds
                // a ','; each test looks at its own separator only. Example: text 0.1 refuses
                // another '.', and text 0,1 refuses another ','.
                if (!Char.IsControl(e.KeyChar) && !Char.IsDigit(e.KeyChar) &&
                    (e.KeyChar != '.') && (e.KeyChar != ','))
                    e.Handled = true;

                // only allow one decimal point
                if ((e.KeyChar == '.' && (sender as TextBox).Text.IndexOf('.') > -1) || (e.KeyChar == ',' && (sender as TextBox).Text.IndexOf(',') > -1))
                    e.Handled = true;
            }
        }

        private void EventHandlerDataError ( object sender , DataGridViewDataErrorEventArgs e )
        {
            // Shown for any DataError raised by the three grids, for example when typed text
            // cannot be converted to the bound property's type. Because a handler is attached, the
            // grid does not show its default error dialog. The event arguments are left unchanged.
            MessageBox.Show( Properties.Resources.RS_Ungueltige_Tarifeingabe , Properties.Resources.RS_Fehlermeldung );
        }

        #endregion

        private void textBoxInstallationType_Leave ( object sender , EventArgs e )
        {
            // When the installation type box is left empty, Select puts focus back on it, so the
            // user returns to it until text is entered.
            if ( this.textBoxInstallationType.Text.IsEmpty( ) )
                this.textBoxInstallationType.Select( );
        }

        private void textBoxName_ValueChanged ( object sender , EventArgs e )
        {
            // Reacts to every text change rather than to leaving: as soon as the name becomes
            // empty, the box is selected again.
            if ( this.textBoxName.Text.IsEmpty( ) )
                this.textBoxName.Select( );
        }

        private void dateTimeValidFrom_ValueChanged ( object sender , EventArgs e )
        {
            // Checks the editor's displayed text, not its value. When that text is empty, the date
            // editor is selected again.
            if ( this.dateTimeValidFrom.Text.IsEmpty( ) )
                this.dateTimeValidFrom.Select( );
        }

        protected override void Dispose ( bool disposing )
        {
            // Disposes the component container when it exists and disposing is true. Base.Dispose
            // then releases the form and its child controls.
            if ( disposing && components != null )
            {
                components.Dispose ( );
            }
            base.Dispose ( disposing );
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Builds the controls and their layout. Most texts, sizes, positions and images come from
        /// the form's resources through ApplyResources, keyed by each control's name. Layout is
        /// suspended and the ISupportInitialize controls enter init mode first; the closing block
        /// resumes and ends them in matching order, so property changes do not trigger a layout
        /// pass one at a time.
        /// </summary>
        private void InitializeComponent ( )
        {
            // Reads the resources attached to FormProductionTariff, picking the variant for the
            // current UI culture where one exists.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormProductionTariff));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            DataGridViewCellStyle dataGridViewCellStyle1 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle2 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle3 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle4 = new DataGridViewCellStyle();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            DataGridViewCellStyle dataGridViewCellStyle5 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle6 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle7 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle8 = new DataGridViewCellStyle();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            DataGridViewCellStyle dataGridViewCellStyle9 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle10 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle11 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle12 = new DataGridViewCellStyle();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            DataGridViewCellStyle dataGridViewCellStyle13 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle14 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle15 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle16 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle17 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle18 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle19 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle20 = new DataGridViewCellStyle();
            DataGridViewCellStyle dataGridViewCellStyle21 = new DataGridViewCellStyle();
            // Every control is created before any property is set, because later steps add
            // controls to containers that must already exist.
            this.tableLayoutPanelTop = new TableLayoutPanel();
            this.labelTitle = new Label();
            this.buttonOk = new Button();
            this.panelInfo = new Panel();
            this.tableLayoutPanelInfo = new TableLayoutPanel();
            this.pictureBoxInfo4 = new PictureBox();
            this.pictureBoxInfo5 = new PictureBox();
            this.pictureBoxInfo6 = new PictureBox();
            this.pictureBoxInfo7 = new PictureBox();
            this.pictureBoxInfo2 = new PictureBox();
            this.pictureBoxInfo3 = new PictureBox();
            this.labelInfo1 = new Label();
            this.labelInfo2 = new Label();
            this.labelInfo3 = new Label();
            this.labelInfo4 = new Label();
            this.labelInfo5 = new Label();
            this.labelInfo6 = new Label();
            this.labelInfo7 = new Label();
            this.tableLayoutPanelMain = new TableLayoutPanel();
            this.panelButtons = new Panel();
            this.labelFooter = new Infragistics.Win.Misc.UltraLabel();
            this.buttonHelp = new Button();
            this.buttonCancel = new Button();
            this.buttonSave = new Button();
            this.tableLayoutPanelContent = new TableLayoutPanel();
            this.labelCountry = new Infragistics.Win.Misc.UltraLabel();
            this.comboBoxCountry = new ComboBox();
            this.labelCity = new Infragistics.Win.Misc.UltraLabel();
            this.textBoxCity = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.dataGridViewFeedIn = new DataGridView();
            this.labelFeedInTariff = new Infragistics.Win.Misc.UltraLabel();
            this.labelGenerationTariff = new Infragistics.Win.Misc.UltraLabel();
            this.dataGridViewGeneration = new DataGridView();
            this.labelConsumptionTariff = new Infragistics.Win.Misc.UltraLabel();
            this.dataGridViewConsumption = new DataGridView();
            this.buttonRemoveConsumption = new Button();
            this.buttonAddConsumption = new Button();
            this.buttonAddFeedIn = new Button();
            this.buttonRemoveFeedIn = new Button();
            this.buttonAddGeneration = new Button();
            this.buttonRemoveGeneration = new Button();
            this.labelZoning = new Infragistics.Win.Misc.UltraLabel();
            this.panelZoning = new Panel();
            this.radioButtonNoZoning = new RadioButton();
            this.radioButtonZoning = new RadioButton();
            this.panelPayoutDuration = new Panel();
            this.labelYears = new Infragistics.Win.Misc.UltraLabel();
            this.numericPayoutDuration = new Infragistics.Win.UltraWinEditors.UltraNumericEditor();
            this.panelValidFrom = new Panel();
            this.dateTimeValidFrom = new Infragistics.Win.UltraWinEditors.UltraDateTimeEditor();
            this.textBoxName = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.textBoxInstallationType = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.labelPayoutDuration = new Infragistics.Win.Misc.UltraLabel();
            this.labelValidFrom = new Infragistics.Win.Misc.UltraLabel();
            this.labelName = new Infragistics.Win.Misc.UltraLabel();
            this.labelInstallationType = new Infragistics.Win.Misc.UltraLabel();
            this.comboBoxGroup = new ComboBox();
            this.labelGroup = new Infragistics.Win.Misc.UltraLabel();
            this.buttonEditGroup = new Button();
            this.checkBoxAvailable = new CheckBox();
            this.labelUpdatedAt = new Label();
            this.textBoxUpdatedAt = new Infragistics.Win.UltraWinEditors.UltraTextEditor();
            this.panelConsumptionKind = new Panel();
            this.radioButtonNoExpense = new RadioButton();
            this.radioButtonExpense = new RadioButton();
            this.columnConsumptionPower = new DataGridViewTextBoxColumn();
            this.columnConsumptionTariff = new DataGridViewTextBoxColumn();
            this.columnConsumptionShare = new DataGridViewTextBoxColumn();
            this.columnConsumptionKey = new DataGridViewTextBoxColumn();
            this.columnFeedInPower = new DataGridViewTextBoxColumn();
            this.columnFeedInTariff = new DataGridViewTextBoxColumn();
            this.columnFeedInShare = new DataGridViewTextBoxColumn();
            this.columnFeedInKey = new DataGridViewTextBoxColumn();
            this.columnGenerationPower = new DataGridViewTextBoxColumn();
            this.columnGenerationTariff = new DataGridViewTextBoxColumn();
            this.columnGenerationShare = new DataGridViewTextBoxColumn();
            this.columnGenerationKey = new DataGridViewTextBoxColumn();
            // Each SuspendLayout here is paired with a ResumeLayout near the end of this method.
            this.panelInfo.SuspendLayout();
            this.tableLayoutPanelInfo.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo4)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo5)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo6)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo7)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo2)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo3)).BeginInit();
            this.tableLayoutPanelMain.SuspendLayout();
            this.panelButtons.SuspendLayout();
            this.tableLayoutPanelContent.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxCity)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFeedIn)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewGeneration)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewConsumption)).BeginInit();
            this.panelZoning.SuspendLayout();
            this.panelPayoutDuration.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericPayoutDuration)).BeginInit();
            this.panelValidFrom.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dateTimeValidFrom)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxName)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxInstallationType)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxUpdatedAt)).BeginInit();
            this.panelConsumptionKind.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanelTop
            // 
            this.tableLayoutPanelTop.BackColor = Color.Transparent;
            // Position, size and docking for this panel come from the resource entry named after
            // it.
            resources.ApplyResources(this.tableLayoutPanelTop, "tableLayoutPanelTop");
            this.tableLayoutPanelTop.Name = "tableLayoutPanelTop";
            // 
            // labelTitle
            // 
            resources.ApplyResources(this.labelTitle, "labelTitle");
            this.labelTitle.Name = "labelTitle";
            // 
            // buttonOk
            // 
            resources.ApplyResources(this.buttonOk, "buttonOk");
            // This button closes a modal dialog with OK without any Click handler.
            this.buttonOk.DialogResult = DialogResult.OK;
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.UseVisualStyleBackColor = true;
            // 
            // panelInfo
            // 
            this.panelInfo.Controls.Add(this.tableLayoutPanelInfo);
            resources.ApplyResources(this.panelInfo, "panelInfo");
            this.panelInfo.Name = "panelInfo";
            // 
            // tableLayoutPanelInfo
            // 
            resources.ApplyResources(this.tableLayoutPanelInfo, "tableLayoutPanelInfo");
            // Picture boxes sit in column 2 of rows 2 to 7, and the info labels sit in column 1 of
            // rows 1 to 7.
            this.tableLayoutPanelInfo.Controls.Add(this.pictureBoxInfo4, 2, 4);
            this.tableLayoutPanelInfo.Controls.Add(this.pictureBoxInfo5, 2, 5);
            this.tableLayoutPanelInfo.Controls.Add(this.pictureBoxInfo6, 2, 6);
            this.tableLayoutPanelInfo.Controls.Add(this.pictureBoxInfo7, 2, 7);
            this.tableLayoutPanelInfo.Controls.Add(this.pictureBoxInfo2, 2, 2);
            this.tableLayoutPanelInfo.Controls.Add(this.pictureBoxInfo3, 2, 3);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo1, 1, 1);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo2, 1, 2);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo3, 1, 3);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo4, 1, 4);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo5, 1, 5);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo6, 1, 6);
            this.tableLayoutPanelInfo.Controls.Add(this.labelInfo7, 1, 7);
            this.tableLayoutPanelInfo.Name = "tableLayoutPanelInfo";
            // 
            // pictureBoxInfo4
            // 
            resources.ApplyResources(this.pictureBoxInfo4, "pictureBoxInfo4");
            this.pictureBoxInfo4.Name = "pictureBoxInfo4";
            this.pictureBoxInfo4.TabStop = false;
            // 
            // pictureBoxInfo5
            // 
            resources.ApplyResources(this.pictureBoxInfo5, "pictureBoxInfo5");
            this.pictureBoxInfo5.Name = "pictureBoxInfo5";
            this.pictureBoxInfo5.TabStop = false;
            // 
            // pictureBoxInfo6
            // 
            resources.ApplyResources(this.pictureBoxInfo6, "pictureBoxInfo6");
            this.pictureBoxInfo6.Name = "pictureBoxInfo6";
            this.pictureBoxInfo6.TabStop = false;
            // 
            // pictureBoxInfo7
            // 
            resources.ApplyResources(this.pictureBoxInfo7, "pictureBoxInfo7");
            this.pictureBoxInfo7.Name = "pictureBoxInfo7";
            this.pictureBoxInfo7.TabStop = false;
            // 
            // pictureBoxInfo2
            // 
            resources.ApplyResources(this.pictureBoxInfo2, "pictureBoxInfo2");
            this.pictureBoxInfo2.Name = "pictureBoxInfo2";
            this.pictureBoxInfo2.TabStop = false;
            // 
            // pictureBoxInfo3
            // 
            resources.ApplyResources(this.pictureBoxInfo3, "pictureBoxInfo3");
            this.pictureBoxInfo3.Name = "pictureBoxInfo3";
            this.pictureBoxInfo3.TabStop = false;
            // 
            // labelInfo1
            // 
            resources.ApplyResources(this.labelInfo1, "labelInfo1");
            // labelInfo1 spans two columns, and no picture box is placed in its row.
            this.tableLayoutPanelInfo.SetColumnSpan(this.labelInfo1, 2);
            this.labelInfo1.Name = "labelInfo1";
            // 
            // labelInfo2
            // 
            resources.ApplyResources(this.labelInfo2, "labelInfo2");
            this.labelInfo2.Name = "labelInfo2";
            // 
            // labelInfo3
            // 
            resources.ApplyResources(this.labelInfo3, "labelInfo3");
            this.labelInfo3.Name = "labelInfo3";
            // 
            // labelInfo4
            // 
            resources.ApplyResources(this.labelInfo4, "labelInfo4");
            this.labelInfo4.Name = "labelInfo4";
            // 
            // labelInfo5
            // 
            resources.ApplyResources(this.labelInfo5, "labelInfo5");
            this.labelInfo5.Name = "labelInfo5";
            // 
            // labelInfo6
            // 
            resources.ApplyResources(this.labelInfo6, "labelInfo6");
            this.labelInfo6.Name = "labelInfo6";
            // 
            // labelInfo7
            // 
            resources.ApplyResources(this.labelInfo7, "labelInfo7");
            this.labelInfo7.Name = "labelInfo7";
            // 
            // tableLayoutPanelMain
            // 
            this.tableLayoutPanelMain.BackColor = Color.Transparent;
            resources.ApplyResources(this.tableLayoutPanelMain, "tableLayoutPanelMain");
            // The content table fills row 0 and the button panel sits in row 1 below it.
            this.tableLayoutPanelMain.Controls.Add(this.panelButtons, 0, 1);
            this.tableLayoutPanelMain.Controls.Add(this.tableLayoutPanelContent, 0, 0);
            this.tableLayoutPanelMain.Name = "tableLayoutPanelMain";
            // 
            // panelButtons
            // 
            this.panelButtons.Controls.Add(this.labelFooter);
            // Footer label, help, cancel and save share one panel; ApplyUserRights later moves
            // help and cancel within it.
            this.panelButtons.Controls.Add(this.buttonHelp);
            this.panelButtons.Controls.Add(this.buttonCancel);
            this.panelButtons.Controls.Add(this.buttonSave);
            resources.ApplyResources(this.panelButtons, "panelButtons");
            this.panelButtons.Name = "panelButtons";
            // 
            // labelFooter
            // 
            resources.ApplyResources(this.labelFooter, "labelFooter");
            this.labelFooter.Name = "labelFooter";
            // 
            // buttonHelp
            // 
            resources.ApplyResources(this.buttonHelp, "buttonHelp");
            // Image comes from the Images resource class; the Click handler routes to
            // OnHilfeClicked.
            this.buttonHelp.Image = Images.help;
            this.buttonHelp.Name = "buttonHelp";
            this.buttonHelp.UseVisualStyleBackColor = true;
            this.buttonHelp.Click += new EventHandler(this.buttonHelp_Click);
            // 
            // buttonCancel
            // 
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            // Cancel closes the modal dialog with Cancel and needs no handler; ApplyUserRights
            // relabels it as close for read-only tariffs.
            this.buttonCancel.DialogResult = DialogResult.Cancel;
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // buttonSave
            // 
            resources.ApplyResources(this.buttonSave, "buttonSave");
            // OK here plus the Click handler below: the handler can still keep the dialog open by
            // resetting DialogResult.
            this.buttonSave.DialogResult = DialogResult.OK;
            this.buttonSave.Name = "buttonSave";
            this.buttonSave.UseVisualStyleBackColor = true;
            this.buttonSave.Click += new EventHandler(this.buttonSave_Click);
            // 
            // tableLayoutPanelContent
            // 
            resources.ApplyResources(this.tableLayoutPanelContent, "tableLayoutPanelContent");
            // Header fields sit in column 1 (labels) and column 2 (editors), rows 1 to 14. The
            // three tariff grids sit in column 6 at rows 1, 6 and 11, with their labels in column
            // 5 and their add and remove buttons stacked in column 7.
            this.tableLayoutPanelContent.Controls.Add(this.labelCountry, 1, 1);
            this.tableLayoutPanelContent.Controls.Add(this.comboBoxCountry, 2, 1);
            this.tableLayoutPanelContent.Controls.Add(this.labelCity, 1, 2);
            this.tableLayoutPanelContent.Controls.Add(this.textBoxCity, 2, 2);
            this.tableLayoutPanelContent.Controls.Add(this.dataGridViewFeedIn, 6, 1);
            this.tableLayoutPanelContent.Controls.Add(this.labelFeedInTariff, 5, 1);
            this.tableLayoutPanelContent.Controls.Add(this.labelGenerationTariff, 5, 11);
            this.tableLayoutPanelContent.Controls.Add(this.dataGridViewGeneration, 6, 11);
            this.tableLayoutPanelContent.Controls.Add(this.labelConsumptionTariff, 5, 6);
            this.tableLayoutPanelContent.Controls.Add(this.dataGridViewConsumption, 6, 6);
            this.tableLayoutPanelContent.Controls.Add(this.buttonRemoveConsumption, 7, 7);
            this.tableLayoutPanelContent.Controls.Add(this.buttonAddConsumption, 7, 6);
            this.tableLayoutPanelContent.Controls.Add(this.buttonAddFeedIn, 7, 1);
            this.tableLayoutPanelContent.Controls.Add(this.buttonRemoveFeedIn, 7, 2);
            this.tableLayoutPanelContent.Controls.Add(this.buttonAddGeneration, 7, 11);
            this.tableLayoutPanelContent.Controls.Add(this.buttonRemoveGeneration, 7, 12);
            this.tableLayoutPanelContent.Controls.Add(this.labelZoning, 1, 11);
            this.tableLayoutPanelContent.Controls.Add(this.panelZoning, 2, 11);
            this.tableLayoutPanelContent.Controls.Add(this.panelPayoutDuration, 2, 9);
            this.tableLayoutPanelContent.Controls.Add(this.panelValidFrom, 2, 8);
            this.tableLayoutPanelContent.Controls.Add(this.textBoxName, 2, 7);
            this.tableLayoutPanelContent.Controls.Add(this.textBoxInstallationType, 2, 6);
            this.tableLayoutPanelContent.Controls.Add(this.labelPayoutDuration, 1, 9);
            this.tableLayoutPanelContent.Controls.Add(this.labelValidFrom, 1, 8);
            this.tableLayoutPanelContent.Controls.Add(this.labelName, 1, 7);
            this.tableLayoutPanelContent.Controls.Add(this.labelInstallationType, 1, 6);
            this.tableLayoutPanelContent.Controls.Add(this.comboBoxGroup, 2, 3);
            this.tableLayoutPanelContent.Controls.Add(this.labelGroup, 1, 3);
            this.tableLayoutPanelContent.Controls.Add(this.buttonEditGroup, 3, 3);
            this.tableLayoutPanelContent.Controls.Add(this.checkBoxAvailable, 2, 13);
            this.tableLayoutPanelContent.Controls.Add(this.labelUpdatedAt, 1, 14);
            this.tableLayoutPanelContent.Controls.Add(this.textBoxUpdatedAt, 2, 14);
            this.tableLayoutPanelContent.Controls.Add(this.panelConsumptionKind, 5, 7);
            this.tableLayoutPanelContent.Name = "tableLayoutPanelContent";
            // 
            // labelCountry
            // 
            resources.ApplyResources(appearance1, "appearance1");
            resources.ApplyResources(appearance1.FontData, "appearance1.FontData");
            appearance1.ForceApplyResources = "FontData|";
            this.labelCountry.Appearance = appearance1;
            resources.ApplyResources(this.labelCountry, "labelCountry");
            this.labelCountry.Name = "labelCountry";
            // 
            // comboBoxCountry
            // 
            resources.ApplyResources(this.comboBoxCountry, "comboBoxCountry");
            this.comboBoxCountry.FormattingEnabled = true;
            this.comboBoxCountry.Name = "comboBoxCountry";
            // 
            // labelCity
            // 
            resources.ApplyResources(appearance2, "appearance2");
            resources.ApplyResources(appearance2.FontData, "appearance2.FontData");
            appearance2.ForceApplyResources = "FontData|";
            this.labelCity.Appearance = appearance2;
            resources.ApplyResources(this.labelCity, "labelCity");
            this.labelCity.Name = "labelCity";
            // 
            // textBoxCity
            // 
            resources.ApplyResources(this.textBoxCity, "textBoxCity");
            // City, name, installation type and updated-at boxes are each capped at 255
            // characters.
            this.textBoxCity.MaxLength = 255;
            this.textBoxCity.Name = "textBoxCity";
            // 
            // dataGridViewFeedIn
            // 
            this.dataGridViewFeedIn.AllowUserToAddRows = false;
            this.dataGridViewFeedIn.AllowUserToResizeColumns = false;
            this.dataGridViewFeedIn.AllowUserToResizeRows = false;
            dataGridViewCellStyle1.BackColor = Color.WhiteSmoke;
            dataGridViewCellStyle1.SelectionBackColor = SystemColors.Highlight;
            this.dataGridViewFeedIn.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridViewFeedIn.BorderStyle = BorderStyle.None;
            dataGridViewCellStyle2.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = SystemColors.Control;
            dataGridViewCellStyle2.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle2.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle2.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle2.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle2.WrapMode = DataGridViewTriState.True;
            this.dataGridViewFeedIn.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2;
            resources.ApplyResources(this.dataGridViewFeedIn, "dataGridViewFeedIn");
            this.dataGridViewFeedIn.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            // This order fixes the indexes used by DisplayValuesinDataGridView and
            // DataGrid_KeyPress: 0 power, 1 tariff, 2 share, 3 key. The consumption and generation
            // grids add their columns in the same order.
            this.dataGridViewFeedIn.Columns.AddRange(new DataGridViewColumn[] {
            this.columnFeedInPower,
            this.columnFeedInTariff,
            this.columnFeedInShare,
            this.columnFeedInKey});
            dataGridViewCellStyle3.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = SystemColors.Window;
            dataGridViewCellStyle3.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle3.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle3.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle3.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle3.WrapMode = DataGridViewTriState.False;
            this.dataGridViewFeedIn.DefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridViewFeedIn.Name = "dataGridViewFeedIn";
            dataGridViewCellStyle4.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = SystemColors.Control;
            dataGridViewCellStyle4.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle4.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle4.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle4.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle4.WrapMode = DataGridViewTriState.True;
            this.dataGridViewFeedIn.RowHeadersDefaultCellStyle = dataGridViewCellStyle4;
            this.dataGridViewFeedIn.RowHeadersVisible = false;
            this.dataGridViewFeedIn.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            // Each grid spans five rows of the content table, which leaves its add and remove
            // buttons beside its first two rows.
            this.tableLayoutPanelContent.SetRowSpan(this.dataGridViewFeedIn, 5);
            this.dataGridViewFeedIn.RowTemplate.Height = 20;
            // Both grid events go to handlers shared by all three grids;
            // DataGrid_EditingControlShowing tells the grids apart through sender.
            this.dataGridViewFeedIn.CellClick += new DataGridViewCellEventHandler(this.DataGrid_CellClick);
            this.dataGridViewFeedIn.EditingControlShowing += new DataGridViewEditingControlShowingEventHandler(this.DataGrid_EditingControlShowing);
            // 
            // labelFeedInTariff
            // 
            resources.ApplyResources(appearance3, "appearance3");
            resources.ApplyResources(appearance3.FontData, "appearance3.FontData");
            appearance3.ForceApplyResources = "FontData|";
            this.labelFeedInTariff.Appearance = appearance3;
            resources.ApplyResources(this.labelFeedInTariff, "labelFeedInTariff");
            this.labelFeedInTariff.Name = "labelFeedInTariff";
            this.labelFeedInTariff.Padding = new Padding(0, 5, 0, 5);
            this.tableLayoutPanelContent.SetRowSpan(this.labelFeedInTariff, 2);
            // 
            // labelGenerationTariff
            // 
            resources.ApplyResources(appearance4, "appearance4");
            resources.ApplyResources(appearance4.FontData, "appearance4.FontData");
            appearance4.ForceApplyResources = "FontData|";
            this.labelGenerationTariff.Appearance = appearance4;
            resources.ApplyResources(this.labelGenerationTariff, "labelGenerationTariff");
            this.labelGenerationTariff.Name = "labelGenerationTariff";
            this.labelGenerationTariff.Padding = new Padding(0, 5, 0, 5);
            this.tableLayoutPanelContent.SetRowSpan(this.labelGenerationTariff, 2);
            // 
            // dataGridViewGeneration
            // 
            this.dataGridViewGeneration.AllowUserToAddRows = false;
            this.dataGridViewGeneration.AllowUserToResizeColumns = false;
            this.dataGridViewGeneration.AllowUserToResizeRows = false;
            dataGridViewCellStyle5.BackColor = Color.WhiteSmoke;
            dataGridViewCellStyle5.SelectionBackColor = Color.WhiteSmoke;
            this.dataGridViewGeneration.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle5;
            this.dataGridViewGeneration.BorderStyle = BorderStyle.None;
            dataGridViewCellStyle6.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle6.BackColor = SystemColors.Control;
            dataGridViewCellStyle6.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle6.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle6.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle6.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle6.WrapMode = DataGridViewTriState.True;
            this.dataGridViewGeneration.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle6;
            resources.ApplyResources(this.dataGridViewGeneration, "dataGridViewGeneration");
            this.dataGridViewGeneration.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridViewGeneration.Columns.AddRange(new DataGridViewColumn[] {
            this.columnGenerationPower,
            this.columnGenerationTariff,
            this.columnGenerationShare,
            this.columnGenerationKey});
            dataGridViewCellStyle7.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle7.BackColor = SystemColors.Window;
            dataGridViewCellStyle7.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle7.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle7.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle7.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle7.WrapMode = DataGridViewTriState.False;
            this.dataGridViewGeneration.DefaultCellStyle = dataGridViewCellStyle7;
            this.dataGridViewGeneration.Name = "dataGridViewGeneration";
            dataGridViewCellStyle8.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle8.BackColor = SystemColors.Control;
            dataGridViewCellStyle8.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle8.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle8.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle8.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle8.WrapMode = DataGridViewTriState.True;
            this.dataGridViewGeneration.RowHeadersDefaultCellStyle = dataGridViewCellStyle8;
            this.dataGridViewGeneration.RowHeadersVisible = false;
            this.dataGridViewGeneration.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.tableLayoutPanelContent.SetRowSpan(this.dataGridViewGeneration, 5);
            this.dataGridViewGeneration.RowTemplate.Height = 20;
            this.dataGridViewGeneration.CellClick += new DataGridViewCellEventHandler(this.DataGrid_CellClick);
            this.dataGridViewGeneration.EditingControlShowing += new DataGridViewEditingControlShowingEventHandler(this.DataGrid_EditingControlShowing);
            // 
            // labelConsumptionTariff
            // 
            resources.ApplyResources(appearance5, "appearance5");
            resources.ApplyResources(appearance5.FontData, "appearance5.FontData");
            appearance5.ForceApplyResources = "FontData|";
            this.labelConsumptionTariff.Appearance = appearance5;
            resources.ApplyResources(this.labelConsumptionTariff, "labelConsumptionTariff");
            this.labelConsumptionTariff.Name = "labelConsumptionTariff";
            this.labelConsumptionTariff.Padding = new Padding(0, 5, 0, 5);
            // 
            // dataGridViewConsumption
            // 
            this.dataGridViewConsumption.AllowUserToAddRows = false;
            this.dataGridViewConsumption.AllowUserToResizeColumns = false;
            this.dataGridViewConsumption.AllowUserToResizeRows = false;
            dataGridViewCellStyle9.BackColor = Color.WhiteSmoke;
            dataGridViewCellStyle9.SelectionBackColor = Color.WhiteSmoke;
            this.dataGridViewConsumption.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle9;
            this.dataGridViewConsumption.BorderStyle = BorderStyle.None;
            dataGridViewCellStyle10.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle10.BackColor = SystemColors.Control;
            dataGridViewCellStyle10.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle10.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle10.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle10.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle10.WrapMode = DataGridViewTriState.True;
            this.dataGridViewConsumption.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle10;
            resources.ApplyResources(this.dataGridViewConsumption, "dataGridViewConsumption");
            this.dataGridViewConsumption.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridViewConsumption.Columns.AddRange(new DataGridViewColumn[] {
            this.columnConsumptionPower,
            this.columnConsumptionTariff,
            this.columnConsumptionShare,
            this.columnConsumptionKey});
            dataGridViewCellStyle11.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle11.BackColor = SystemColors.Window;
            dataGridViewCellStyle11.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle11.ForeColor = SystemColors.ControlText;
            dataGridViewCellStyle11.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle11.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle11.WrapMode = DataGridViewTriState.False;
            this.dataGridViewConsumption.DefaultCellStyle = dataGridViewCellStyle11;
            this.dataGridViewConsumption.Name = "dataGridViewConsumption";
            dataGridViewCellStyle12.Alignment = DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle12.BackColor = SystemColors.Control;
            dataGridViewCellStyle12.Font = new Font(DefaultFont.FontFamily, 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            dataGridViewCellStyle12.ForeColor = SystemColors.WindowText;
            dataGridViewCellStyle12.SelectionBackColor = SystemColors.Highlight;
            dataGridViewCellStyle12.SelectionForeColor = SystemColors.HighlightText;
            dataGridViewCellStyle12.WrapMode = DataGridViewTriState.True;
            this.dataGridViewConsumption.RowHeadersDefaultCellStyle = dataGridViewCellStyle12;
            this.dataGridViewConsumption.RowHeadersVisible = false;
            this.dataGridViewConsumption.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing;
            this.tableLayoutPanelContent.SetRowSpan(this.dataGridViewConsumption, 5);
            this.dataGridViewConsumption.RowTemplate.Height = 20;
            this.dataGridViewConsumption.CellClick += new DataGridViewCellEventHandler(this.DataGrid_CellClick);
            this.dataGridViewConsumption.EditingControlShowing += new DataGridViewEditingControlShowingEventHandler(this.DataGrid_EditingControlShowing);
            // 
            // buttonRemoveConsumption
            // 
            resources.ApplyResources(this.buttonRemoveConsumption, "buttonRemoveConsumption");
            // The remove and add buttons skip the tab order, so tabbing moves between inputs only.
            this.buttonRemoveConsumption.Image = Images.zeile_entfernen;
            this.buttonRemoveConsumption.Name = "buttonRemoveConsumption";
            this.buttonRemoveConsumption.TabStop = false;
            this.buttonRemoveConsumption.UseVisualStyleBackColor = true;
            this.buttonRemoveConsumption.Click += new EventHandler(this.buttonRemoveConsumption_Click);
            // 
            // buttonAddConsumption
            // 
            resources.ApplyResources(this.buttonAddConsumption, "buttonAddConsumption");
            this.buttonAddConsumption.Image = Images.zeile_hinzufuegen;
            this.buttonAddConsumption.Name = "buttonAddConsumption";
            this.buttonAddConsumption.TabStop = false;
            this.buttonAddConsumption.UseVisualStyleBackColor = true;
            this.buttonAddConsumption.Click += new EventHandler(this.buttonAddConsumption_Click);
            // 
            // buttonAddFeedIn
            // 
            resources.ApplyResources(this.buttonAddFeedIn, "buttonAddFeedIn");
            this.buttonAddFeedIn.Image = Images.zeile_hinzufuegen;
            this.buttonAddFeedIn.Name = "buttonAddFeedIn";
            this.buttonAddFeedIn.TabStop = false;
            this.buttonAddFeedIn.UseVisualStyleBackColor = true;
            this.buttonAddFeedIn.Click += new EventHandler(this.buttonAddFeedIn_Click);
            // 
            // buttonRemoveFeedIn
            // 
            resources.ApplyResources(this.buttonRemoveFeedIn, "buttonRemoveFeedIn");
            this.buttonRemoveFeedIn.Image = Images.zeile_entfernen;
            this.buttonRemoveFeedIn.Name = "buttonRemoveFeedIn";
            this.buttonRemoveFeedIn.TabStop = false;
            this.buttonRemoveFeedIn.UseVisualStyleBackColor = true;
            this.buttonRemoveFeedIn.Click += new EventHandler(this.buttonRemoveFeedIn_Click);
            // 
            // buttonAddGeneration
            // 
            resources.ApplyResources(this.buttonAddGeneration, "buttonAddGeneration");
            this.buttonAddGeneration.Image = Images.zeile_hinzufuegen;
            this.buttonAddGeneration.Name = "buttonAddGeneration";
            this.buttonAddGeneration.TabStop = false;
            this.buttonAddGeneration.UseVisualStyleBackColor = true;
            this.buttonAddGeneration.Click += new EventHandler(this.buttonAddGeneration_Click);
            // 
            // buttonRemoveGeneration
            // 
            resources.ApplyResources(this.buttonRemoveGeneration, "buttonRemoveGeneration");
            this.buttonRemoveGeneration.Image = Images.zeile_entfernen;
            this.buttonRemoveGeneration.Name = "buttonRemoveGeneration";
            this.buttonRemoveGeneration.TabStop = false;
            this.buttonRemoveGeneration.UseVisualStyleBackColor = true;
            this.buttonRemoveGeneration.Click += new EventHandler(this.buttonRemoveGeneration_Click);
            // 
            // labelZoning
            // 
            resources.ApplyResources(appearance6, "appearance6");
            resources.ApplyResources(appearance6.FontData, "appearance6.FontData");
            appearance6.ForceApplyResources = "FontData|";
            this.labelZoning.Appearance = appearance6;
            resources.ApplyResources(this.labelZoning, "labelZoning");
            this.labelZoning.Name = "labelZoning";
            // 
            // panelZoning
            // 
            this.panelZoning.Controls.Add(this.radioButtonNoZoning);
            this.panelZoning.Controls.Add(this.radioButtonZoning);
            resources.ApplyResources(this.panelZoning, "panelZoning");
            this.panelZoning.Name = "panelZoning";
            this.panelZoning.TabStop = true;
            // 
            // radioButtonNoZoning
            // 
            resources.ApplyResources(this.radioButtonNoZoning, "radioButtonNoZoning");
            this.radioButtonNoZoning.Name = "radioButtonNoZoning";
            this.radioButtonNoZoning.TabStop = true;
            this.radioButtonNoZoning.UseVisualStyleBackColor = true;
            // 
            // radioButtonZoning
            // 
            resources.ApplyResources(this.radioButtonZoning, "radioButtonZoning");
            this.radioButtonZoning.Name = "radioButtonZoning";
            this.radioButtonZoning.TabStop = true;
            this.radioButtonZoning.UseVisualStyleBackColor = true;
            // 
            // panelPayoutDuration
            // 
            this.panelPayoutDuration.Controls.Add(this.labelYears);
            this.panelPayoutDuration.Controls.Add(this.numericPayoutDuration);
            resources.ApplyResources(this.panelPayoutDuration, "panelPayoutDuration");
            this.panelPayoutDuration.Name = "panelPayoutDuration";
            this.panelPayoutDuration.TabStop = true;
            // 
            // labelYears
            // 
            resources.ApplyResources(this.labelYears, "labelYears");
            this.labelYears.Name = "labelYears";
            // 
            // numericPayoutDuration
            // 
            resources.ApplyResources(this.numericPayoutDuration, "numericPayoutDuration");
            // The payout duration can only take values from 1 through 99, matching the ToInt
            // conversion in SaveViewModel.
            this.numericPayoutDuration.MaxValue = 99D;
            this.numericPayoutDuration.MinValue = 1;
            this.numericPayoutDuration.Name = "numericPayoutDuration";
            // 
            // panelValidFrom
            // 
            this.panelValidFrom.Controls.Add(this.dateTimeValidFrom);
            resources.ApplyResources(this.panelValidFrom, "panelValidFrom");
            this.panelValidFrom.Name = "panelValidFrom";
            this.panelValidFrom.TabStop = true;
            // 
            // dateTimeValidFrom
            // 
            this.dateTimeValidFrom.BorderStyle = Infragistics.Win.UIElementBorderStyle.WindowsVista;
            // Designer default value, replaced by LoadViewModel whenever a view model is present.
            // MinDate below sets the earliest date the editor allows.
            this.dateTimeValidFrom.DateTime = new DateTime(2012, 2, 7, 0, 0, 0, 0);
            this.dateTimeValidFrom.DisplayStyle = Infragistics.Win.EmbeddableElementDisplayStyle.WindowsVista;
            resources.ApplyResources(this.dateTimeValidFrom, "dateTimeValidFrom");
            this.dateTimeValidFrom.MaskInput = "{date}";
            this.dateTimeValidFrom.MinDate = new DateTime(1999, 1, 1, 0, 0, 0, 0);
            this.dateTimeValidFrom.Name = "dateTimeValidFrom";
            this.dateTimeValidFrom.Value = new DateTime(2012, 2, 7, 0, 0, 0, 0);
            // Wired to the handler that reselects the editor when its text is empty.
            this.dateTimeValidFrom.ValueChanged += new EventHandler(this.dateTimeValidFrom_ValueChanged);
            // 
            // textBoxName
            // 
            resources.ApplyResources(this.textBoxName, "textBoxName");
            this.textBoxName.MaxLength = 255;
            this.textBoxName.Name = "textBoxName";
            // ValueChanged fires on every edit, so the empty-name check runs while typing.
            this.textBoxName.ValueChanged += new EventHandler(this.textBoxName_ValueChanged);
            // 
            // textBoxInstallationType
            // 
            resources.ApplyResources(this.textBoxInstallationType, "textBoxInstallationType");
            this.textBoxInstallationType.MaxLength = 255;
            this.textBoxInstallationType.Name = "textBoxInstallationType";
            // Leave is used here instead of ValueChanged, so the empty check runs only when focus
            // moves away.
            this.textBoxInstallationType.Leave += new EventHandler(this.textBoxInstallationType_Leave);
            // 
            // labelPayoutDuration
            // 
            resources.ApplyResources(appearance7, "appearance7");
            resources.ApplyResources(appearance7.FontData, "appearance7.FontData");
            appearance7.ForceApplyResources = "FontData|";
            this.labelPayoutDuration.Appearance = appearance7;
            resources.ApplyResources(this.labelPayoutDuration, "labelPayoutDuration");
            this.labelPayoutDuration.Name = "labelPayoutDuration";
            // 
            // labelValidFrom
            // 
            resources.ApplyResources(appearance8, "appearance8");
            resources.ApplyResources(appearance8.FontData, "appearance8.FontData");
            appearance8.ForceApplyResources = "FontData|";
            this.labelValidFrom.Appearance = appearance8;
            resources.ApplyResources(this.labelValidFrom, "labelValidFrom");
            this.labelValidFrom.Name = "labelValidFrom";
            // 
            // labelName
            // 
            resources.ApplyResources(appearance9, "appearance9");
            resources.ApplyResources(appearance9.FontData, "appearance9.FontData");
            appearance9.ForceApplyResources = "FontData|";
            this.labelName.Appearance = appearance9;
            resources.ApplyResources(this.labelName, "labelName");
            this.labelName.Name = "labelName";
            // 
            // labelInstallationType
            // 
            resources.ApplyResources(appearance10, "appearance10");
            resources.ApplyResources(appearance10.FontData, "appearance10.FontData");
            appearance10.ForceApplyResources = "FontData|";
            this.labelInstallationType.Appearance = appearance10;
            resources.ApplyResources(this.labelInstallationType, "labelInstallationType");
            this.labelInstallationType.Name = "labelInstallationType";
            // 
            // comboBoxGroup
            // 
            this.comboBoxGroup.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxGroup, "comboBoxGroup");
            this.comboBoxGroup.Name = "comboBoxGroup";
            // 
            // labelGroup
            // 
            resources.ApplyResources(appearance11, "appearance11");
            resources.ApplyResources(appearance11.FontData, "appearance11.FontData");
            appearance11.ForceApplyResources = "FontData|";
            this.labelGroup.Appearance = appearance11;
            resources.ApplyResources(this.labelGroup, "labelGroup");
            this.labelGroup.Name = "labelGroup";
            // 
            // buttonEditGroup
            // 
            resources.ApplyResources(this.buttonEditGroup, "buttonEditGroup");
            // Image from the Images resource class; no Click handler is attached in this method.
            this.buttonEditGroup.Image = Images.bearbeiten;
            this.buttonEditGroup.Name = "buttonEditGroup";
            this.buttonEditGroup.TabStop = false;
            this.buttonEditGroup.UseVisualStyleBackColor = true;
            // 
            // checkBoxAvailable
            // 
            resources.ApplyResources(this.checkBoxAvailable, "checkBoxAvailable");
            this.checkBoxAvailable.Name = "checkBoxAvailable";
            this.checkBoxAvailable.UseVisualStyleBackColor = true;
            // 
            // labelUpdatedAt
            // 
            resources.ApplyResources(this.labelUpdatedAt, "labelUpdatedAt");
            this.labelUpdatedAt.Name = "labelUpdatedAt";
            // 
            // textBoxUpdatedAt
            // 
            resources.ApplyResources(this.textBoxUpdatedAt, "textBoxUpdatedAt");
            this.textBoxUpdatedAt.MaxLength = 255;
            this.textBoxUpdatedAt.Name = "textBoxUpdatedAt";
            // Display only: read-only, skipped by tab, and never read by SaveViewModel.
            this.textBoxUpdatedAt.ReadOnly = true;
            this.textBoxUpdatedAt.TabStop = false;
            // 
            // panelConsumptionKind
            // 
            this.panelConsumptionKind.Controls.Add(this.radioButtonExpense);
            this.panelConsumptionKind.Controls.Add(this.radioButtonNoExpense);
            resources.ApplyResources(this.panelConsumptionKind, "panelConsumptionKind");
            this.panelConsumptionKind.Name = "panelConsumptionKind";
            // Spans two rows below the consumption label.
            this.tableLayoutPanelContent.SetRowSpan(this.panelConsumptionKind, 2);
            // 
            // radioButtonNoExpense
            // 
            resources.ApplyResources(this.radioButtonNoExpense, "radioButtonNoExpense");
            this.radioButtonNoExpense.Name = "radioButtonNoExpense";
            this.radioButtonNoExpense.TabStop = true;
            this.radioButtonNoExpense.UseVisualStyleBackColor = true;
            // 
            // radioButtonExpense
            // 
            resources.ApplyResources(this.radioButtonExpense, "radioButtonExpense");
            this.radioButtonExpense.Name = "radioButtonExpense";
            this.radioButtonExpense.TabStop = true;
            this.radioButtonExpense.UseVisualStyleBackColor = true;
            // 
            // columnConsumptionPower
            // 
            this.columnConsumptionPower.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle13.SelectionBackColor = Color.White;
            this.columnConsumptionPower.DefaultCellStyle = dataGridViewCellStyle13;
            resources.ApplyResources(this.columnConsumptionPower, "columnConsumptionPower");
            this.columnConsumptionPower.Name = "columnConsumptionPower";
            this.columnConsumptionPower.Resizable = DataGridViewTriState.False;
            // 
            // columnConsumptionTariff
            // 
            this.columnConsumptionTariff.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle14.SelectionBackColor = Color.White;
            this.columnConsumptionTariff.DefaultCellStyle = dataGridViewCellStyle14;
            resources.ApplyResources(this.columnConsumptionTariff, "columnConsumptionTariff");
            this.columnConsumptionTariff.Name = "columnConsumptionTariff";
            this.columnConsumptionTariff.Resizable = DataGridViewTriState.False;
            // 
            // columnConsumptionShare
            // 
            this.columnConsumptionShare.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle15.SelectionBackColor = Color.White;
            this.columnConsumptionShare.DefaultCellStyle = dataGridViewCellStyle15;
            resources.ApplyResources(this.columnConsumptionShare, "columnConsumptionShare");
            // Share columns across all three grids accept at most 3 characters, which pairs with
            // the value-above-100 check in DataGrid_KeyPress.
            this.columnConsumptionShare.MaxInputLength = 3;
            this.columnConsumptionShare.Name = "columnConsumptionShare";
            // 
            // columnConsumptionKey
            // 
            resources.ApplyResources(this.columnConsumptionKey, "columnConsumptionKey");
            this.columnConsumptionKey.Name = "columnConsumptionKey";
            // 
            // columnFeedInPower
            // 
            this.columnFeedInPower.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle16.SelectionBackColor = Color.White;
            this.columnFeedInPower.DefaultCellStyle = dataGridViewCellStyle16;
            resources.ApplyResources(this.columnFeedInPower, "columnFeedInPower");
            // Only the feed-in power and tariff columns set a 10-character input limit; the other
            // grids' power and tariff columns set none here.
            this.columnFeedInPower.MaxInputLength = 10;
            this.columnFeedInPower.Name = "columnFeedInPower";
            this.columnFeedInPower.Resizable = DataGridViewTriState.False;
            // 
            // columnFeedInTariff
            // 
            this.columnFeedInTariff.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle17.SelectionBackColor = Color.White;
            this.columnFeedInTariff.DefaultCellStyle = dataGridViewCellStyle17;
            resources.ApplyResources(this.columnFeedInTariff, "columnFeedInTariff");
            this.columnFeedInTariff.MaxInputLength = 10;
            this.columnFeedInTariff.Name = "columnFeedInTariff";
            this.columnFeedInTariff.Resizable = DataGridViewTriState.False;
            // 
            // columnFeedInShare
            // 
            this.columnFeedInShare.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle18.SelectionBackColor = Color.White;
            // The feed-in share column wraps long text inside the cell.
            dataGridViewCellStyle18.WrapMode = DataGridViewTriState.True;
            this.columnFeedInShare.DefaultCellStyle = dataGridViewCellStyle18;
            resources.ApplyResources(this.columnFeedInShare, "columnFeedInShare");
            this.columnFeedInShare.MaxInputLength = 3;
            this.columnFeedInShare.Name = "columnFeedInShare";
            // 
            // columnFeedInKey
            // 
            resources.ApplyResources(this.columnFeedInKey, "columnFeedInKey");
            this.columnFeedInKey.Name = "columnFeedInKey";
            // 
            // columnGenerationPower
            // 
            this.columnGenerationPower.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle19.SelectionBackColor = Color.White;
            this.columnGenerationPower.DefaultCellStyle = dataGridViewCellStyle19;
            resources.ApplyResources(this.columnGenerationPower, "columnGenerationPower");
            this.columnGenerationPower.Name = "columnGenerationPower";
            this.columnGenerationPower.Resizable = DataGridViewTriState.False;
            // 
            // columnGenerationTariff
            // 
            this.columnGenerationTariff.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
            dataGridViewCellStyle20.SelectionBackColor = Color.White;
            this.columnGenerationTariff.DefaultCellStyle = dataGridViewCellStyle20;
            resources.ApplyResources(this.columnGenerationTariff, "columnGenerationTariff");
            this.columnGenerationTariff.Name = "columnGenerationTariff";
            this.columnGenerationTariff.Resizable = DataGridViewTriState.False;
            // 
            // columnGenerationShare
            // 
            this.columnGenerationShare.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill;
            dataGridViewCellStyle21.SelectionBackColor = Color.White;
            this.columnGenerationShare.DefaultCellStyle = dataGridViewCellStyle21;
            // Weight used when this Fill column shares leftover width with other Fill columns.
            this.columnGenerationShare.FillWeight = 17.54385F;
            resources.ApplyResources(this.columnGenerationShare, "columnGenerationShare");
            this.columnGenerationShare.MaxInputLength = 3;
            this.columnGenerationShare.Name = "columnGenerationShare";
            // 
            // columnGenerationKey
            // 
            resources.ApplyResources(this.columnGenerationKey, "columnGenerationKey");
            this.columnGenerationKey.Name = "columnGenerationKey";
            // 
            // FormProductionTariff
            // 
            resources.ApplyResources(this, "$this");
            // Sizes scale with the font, so resource-defined positions adapt to larger system
            // fonts.
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanelMain);
            this.Name = "FormProductionTariff";
            // Routes F1 on the form to OnHilfeClicked, the same path as the help button.
            this.HelpRequested += new HelpEventHandler(this.FormeigenesProduktionstariffs_HelpRequested);
            // ResumeLayout(false) defers layout, and the PerformLayout calls then lay out each
            // container once.
            this.panelInfo.ResumeLayout(false);
            this.tableLayoutPanelInfo.ResumeLayout(false);
            this.tableLayoutPanelInfo.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo4)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo5)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo6)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo7)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo2)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxInfo3)).EndInit();
            this.tableLayoutPanelMain.ResumeLayout(false);
            this.panelButtons.ResumeLayout(false);
            this.tableLayoutPanelContent.ResumeLayout(false);
            this.tableLayoutPanelContent.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxCity)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewFeedIn)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewGeneration)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewConsumption)).EndInit();
            this.panelZoning.ResumeLayout(false);
            this.panelZoning.PerformLayout();
            this.panelPayoutDuration.ResumeLayout(false);
            this.panelPayoutDuration.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericPayoutDuration)).EndInit();
            this.panelValidFrom.ResumeLayout(false);
            this.panelValidFrom.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dateTimeValidFrom)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxName)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxInstallationType)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.textBoxUpdatedAt)).EndInit();
            this.panelConsumptionKind.ResumeLayout(false);
            this.panelConsumptionKind.PerformLayout();
            // Resumes the form's own layout last, after every child container has been resumed.
            this.ResumeLayout(false);
        }

        #endregion

        /// <summary>
        /// Designer container; InitializeComponent in this file does not assign it, and Dispose
        /// disposes it only when it is set.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private TableLayoutPanel tableLayoutPanelTop;
        private Label labelTitle;
        private Button buttonOk;
        private Panel panelInfo;
        private TableLayoutPanel tableLayoutPanelInfo;
        private PictureBox pictureBoxInfo4;
        private PictureBox pictureBoxInfo5;
        private PictureBox pictureBoxInfo6;
        private PictureBox pictureBoxInfo7;
        private PictureBox pictureBoxInfo2;
        private PictureBox pictureBoxInfo3;
        private Label labelInfo1;
        private Label labelInfo2;
        private Label labelInfo3;
        private Label labelInfo4;
        private Label labelInfo5;
        private Label labelInfo6;
        private Label labelInfo7;
        private TableLayoutPanel tableLayoutPanelMain;
        private Panel panelButtons;
        private Button buttonCancel;
        private Button buttonSave;
        private TableLayoutPanel tableLayoutPanelContent;
        private Infragistics.Win.Misc.UltraLabel labelCountry;
        private Infragistics.Win.Misc.UltraLabel labelGroup;
        private Panel panelPayoutDuration;
        private ComboBox comboBoxCountry;
        private ComboBox comboBoxGroup;
        private Infragistics.Win.Misc.UltraLabel labelCity;
        private Infragistics.Win.Misc.UltraLabel labelInstallationType;
        private Infragistics.Win.Misc.UltraLabel labelName;
        private Infragistics.Win.Misc.UltraLabel labelPayoutDuration;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor textBoxName;
        private Infragistics.Win.Misc.UltraLabel labelFeedInTariff;
        private Infragistics.Win.Misc.UltraLabel labelGenerationTariff;
        private Infragistics.Win.Misc.UltraLabel labelConsumptionTariff;
        private Button buttonHelp;
        private Button buttonEditGroup;
        private Infragistics.Win.Misc.UltraLabel labelYears;
        private Infragistics.Win.UltraWinEditors.UltraNumericEditor numericPayoutDuration;
        private Infragistics.Win.Misc.UltraLabel labelValidFrom;
        /// <summary>
        /// Feed-in grid; its DataSource becomes the BindingList built by
        /// DisplayValuesinDataGridView.
        /// </summary>
        private DataGridView dataGridViewFeedIn;
        private Panel panelValidFrom;
        private Infragistics.Win.UltraWinEditors.UltraDateTimeEditor dateTimeValidFrom;
        private Infragistics.Win.Misc.UltraLabel labelZoning;
        private Panel panelZoning;
        private RadioButton radioButtonNoZoning;
        private RadioButton radioButtonZoning;
        private DataGridView dataGridViewGeneration;
        private DataGridView dataGridViewConsumption;
        private Button buttonAddFeedIn;
        private Button buttonAddConsumption;
        private Button buttonAddGeneration;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor textBoxCity;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor textBoxInstallationType;
        private Button buttonRemoveFeedIn;
        private Button buttonRemoveGeneration;
        private Button buttonRemoveConsumption;
        private Infragistics.Win.Misc.UltraLabel labelFooter;
        private CheckBox checkBoxAvailable;
        private Label labelUpdatedAt;
        private Infragistics.Win.UltraWinEditors.UltraTextEditor textBoxUpdatedAt;
        private Panel panelConsumptionKind;
        private RadioButton radioButtonExpense;
        private RadioButton radioButtonNoExpense;
        private DataGridViewTextBoxColumn columnConsumptionPower;
        private DataGridViewTextBoxColumn columnConsumptionTariff;
        private DataGridViewTextBoxColumn columnConsumptionShare;
        private DataGridViewTextBoxColumn columnConsumptionKey;
        private DataGridViewTextBoxColumn columnFeedInPower;
        private DataGridViewTextBoxColumn columnFeedInTariff;
        private DataGridViewTextBoxColumn columnFeedInShare;
        private DataGridViewTextBoxColumn columnFeedInKey;
        private DataGridViewTextBoxColumn columnGenerationPower;
        private DataGridViewTextBoxColumn columnGenerationTariff;
        private DataGridViewTextBoxColumn columnGenerationShare;
        private DataGridViewTextBoxColumn columnGenerationKey;
    }
}
