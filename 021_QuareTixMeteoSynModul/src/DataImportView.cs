/*
 * A WinForms user control for importing monthly solar irradiation (G) and temperature (T) values
 * together with a from/to year range. It uses two Infragistics grids that share the same Month, G
 * and T columns. gdHeader shows a single header row whose G and T cells are drop-down lists of
 * units. gdData holds one row per month, bound to the list handed to SetData. The calling code
 * fills the unit dictionaries, Header and data, then reacts to the events this control raises for
 * data edits, unit changes, OK and Cancel. It flags invalid input by colouring text and setting
 * tooltips through the Mark and Clear methods. SetStyles runs on Load and looks up the value lists
 * that the unit setters create, so those setters need to run first.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.MeteoSynModul.Properties;
using Infragistics.Win;
using Infragistics.Win.UltraWinGrid;

namespace QuareTix.MeteoSynModul
{
    public class DataImportView : UserControl, IDataImportView
    {
        #region constants

        /// <summary>
        /// Column key for irradiation. It is shared by both grids and is also the name of the
        /// header's irradiation value list.
        /// </summary>
        private const string IrradiationColName = "G";

        /// <summary>
        /// Column key for the month column in both grids. This column is shown but never editable.
        /// </summary>
        private const string MonthColName = "Month";

        /// <summary>
        /// Column key for temperature. It is shared by both grids and is also the name of the
        /// header's temperature value list.
        /// </summary>
        private const string TemperatureColName = "T";

        #endregion

        #region fields

        /// <summary>
        /// Width of both the G and T columns. SetOrderAndWith also uses it to size each grid as a
        /// whole.
        /// </summary>
        private readonly int _dataColWidth = 130;

        private readonly Color _defaultColor = Color.Black;

        private readonly Color _errorColor = Color.OrangeRed;

        private readonly int _monthColWidth = 55;

        /// <summary>
        /// Backing table for gdHeader. It is expected to hold the Month, G and T columns and at
        /// least one row, because the unit setters write into Rows[0].
        /// </summary>
        private DataTable _header;

        /// <summary>
        /// Each key is stored as the data value of a drop-down item and its string is the text
        /// shown. The reverse lookup in SetSelectedIrradiationUnit uses the same map.
        /// </summary>
        private Dictionary<IrradiationImportUnit, string> _irradiationUnits;

        private Dictionary<TemperatureUnit, string> _tempUnits;

        private IContainer components;

        private BackgroundWorker backgroundWorker1;

        private Infragistics.Win.UltraWinDataSource.UltraDataSource ultraDataSource1;

        private BackgroundWorker backgroundWorker2;

        private Button button1;

        private GroupBox groupBox3;

        private TextBox tbDatasource;

        private Button button2;

        private GroupBox groupBox4;

        private UltraGrid gdData;

        private UltraGrid gdHeader;

        private GroupBox groupBox5;

        private CheckBox checkBox2;

        private TextBox tbVon;

        private TextBox tbBis;

        private Label lbVon;

        private Label lbBis;

        #endregion

        #region constructors

        public DataImportView()
        {
            InitializeComponent();

            GuiConfigurator.Instance.ConfigureControls(this);

            // set tooltips
            var toolTip1 = new ToolTip
                           {
                               AutomaticDelay = 5000,
                               AutoPopDelay = 50000,
                               InitialDelay = 100,
                               ReshowDelay = 500
                           };

            // Both year boxes hint that a four-digit year is expected.
            toolTip1.SetToolTip(tbBis, "YYYY");
            toolTip1.SetToolTip(tbVon, "YYYY");
        }

        #endregion

        #region delegates

        public delegate void CancelEventHandler();

        public delegate void DataChangedEventHandler();

        public delegate void InputChangedEventHandler();

        public delegate void IrradiationUnitChangedEventHandler(IrradiationImportUnit irradiationUnit);

        public delegate void TemperatureUnitChangedEventHandler(TemperatureUnit tempUnit);

        #endregion

        #region events

        public event CancelEventHandler CancelClick;

        public event DataChangedEventHandler DataChanged;

        public event InputChangedEventHandler InputChanged;

        public event IrradiationUnitChangedEventHandler IrradiationUnitChanged;

        public event TemperatureUnitChangedEventHandler TempUnitChanged;

        #endregion

        #region properties

        /// <summary>
        /// Returns the raw "to" year text. The Leave and KeyUp handlers only recolour it and never
        /// reject or change the text.
        /// </summary>
        public string Bis
        {
            get { return tbBis.Text; }
            set { tbBis.Text = value; }
        }

        public string DSource
        {
            get { return tbDatasource.Text; }
            set { tbDatasource.Text = value; }
        }

        /// <summary>
        ///     Gets or sets the header.
        /// </summary>
        /// <value>The header.</value>
        public DataTable Header
        {
            get { return _header; }
            set
            {
                _header = value;
                // Binding comes before SetOrderAndWith because the column order and widths apply
                // to the columns the new table creates.
                gdHeader.DataSource = _header;

                SetOrderAndWith(gdHeader);
            }
        }

        /// <summary>
        ///     Gets or sets the possible irradiation units.
        /// </summary>
        public Dictionary<IrradiationImportUnit, string> IrradiationUnits
        {
            get { return _irradiationUnits; }
            // SetIrradiationUnits fills the drop-down only when no list of that name exists yet. A
            // later assignment replaces this dictionary, but the items already shown stay as they
            // are.
            set
            {
                _irradiationUnits = value;
                SetIrradiationUnits();
            }
        }

        /// <summary>
        ///     Gets or sets the possible temperature units.
        /// </summary>
        public Dictionary<TemperatureUnit, string> TempUnits
        {
            get { return _tempUnits; }
            set
            {
                _tempUnits = value;
                SetTempUnits();
            }
        }

        /// <summary>
        ///     Gets or sets the von
        /// </summary>
        /// <value>The von.</value>
        public string Von
        {
            get { return tbVon.Text; }
            set { tbVon.Text = value; }
        }

        #endregion

        #region methods

        /// <summary>
        /// month is used directly as a row index into gdData, so it must lie within the bound rows.
        /// </summary>
        public void ClearIrradiationError(int month)
        {
            ClearErrorInCell(IrradiationColName, month);
        }

        public void ClearTemperatureError(int month)
        {
            ClearErrorInCell(TemperatureColName, month);
        }

        public void ClearTimespanError()
        {
            tbBis.ForeColor = _defaultColor;
            tbVon.ForeColor = _defaultColor;
        }

        /// <summary>
        /// Returns true only when the temperature drop-down has an item past the first one
        /// selected. Index 0 and -1 (nothing selected) give false. Any exception, for example when
        /// the column or list does not exist yet, also gives false.
        /// </summary>
        public bool IsTemperatureWithInput()
        {
            try
            {
                int selectedIndex = gdHeader.DisplayLayout.Bands[0].Columns[TemperatureColName].ValueList.SelectedItemIndex;

                return (selectedIndex > 0);
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Colours the G cell of that row and puts msg in its tooltip. ClearIrradiationError resets
        /// both.
        /// </summary>
        public void MarkIrradiationError(int month, string msg)
        {
            MarkErrorInCell(IrradiationColName, month, msg);
        }

        public void MarkTemperatureError(int month, string msg)
        {
            MarkErrorInCell(TemperatureColName, month, msg);
        }

        /// <summary>
        /// Only the colour changes. Bis and Von still return the entered text.
        /// </summary>
        public void MarkTimespanError()
        {
            tbBis.ForeColor = _errorColor;
            tbVon.ForeColor = _errorColor;
        }

        /// <summary>
        /// The month list must not be empty, because the height is taken from the first row's first
        /// cell.
        /// </summary>
        public void SetData(List<MonthVals> months)
        {
            gdData.DataSource = months;

            SetMonthCellBehaviour();
            SetColumnFormat();

            // The grid is sized to about twelve rows. For example, a cell height of 20 gives 20 *
            // 12 - 9 = 231 pixels.
            gdData.Height = gdData.Rows[0].Cells[0].Height * 12 - 9;
        }

        public void SetSelectedIrradiationUnit(IrradiationImportUnit selectedIrradiationUnit)
        {
            string irradiationDescription;
            // If the unit is not a key, TryGetValue leaves the description null and the cell is
            // set to null.
            IrradiationUnits.TryGetValue(selectedIrradiationUnit, out irradiationDescription);
            gdHeader.Rows[0].Cells[IrradiationColName].Value = irradiationDescription;
        }

        public void SetSelectedTemperatureUnit(TemperatureUnit selectedTempUnit)
        {
            string tempUnitDescription;
            TempUnits.TryGetValue(selectedTempUnit, out tempUnitDescription);
            gdHeader.Rows[0].Cells[TemperatureColName].Value = tempUnitDescription;
            // Temperature values can be typed in only for DefaultValue999. Every other unit makes
            // the T column read-only.
            TemperatureColIsEditable(selectedTempUnit == TemperatureUnit.DefaultValue999);
        }

        public void TemperatureColIsEditable(bool editable)
        {
            UltraGridColumn tempCol = gdData.DisplayLayout.Bands[0].Columns[TemperatureColName];
            tempCol.CellActivation = editable ? Activation.AllowEdit : Activation.NoEdit;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Right-aligns every column of the first band. Both grids' InitializeLayout handlers use
        /// this.
        /// </summary>
        private static void AlignRight(InitializeLayoutEventArgs e)
        {
            for (int i = 0; i < e.Layout.Bands[0].Columns.Count; ++i)
            {
                e.Layout.Bands[0].Columns[i].CellAppearance.TextHAlign = HAlign.Right;
            }
        }

        /// <summary>
        /// Runs when a year box loses focus. Empty text is accepted with the default colour. Text
        /// that is not a number, or a year outside 1900 to the current year inclusive, is shown in
        /// the error colour; for example 1899 turns red and 2000 stays black.
        /// </summary>
        private void CheckYearValues(object sender)
        {
            var tb = (TextBox)sender;
            tb.ForeColor = _defaultColor;

            if (tb.Text == string.Empty)
            {
                return;
            }

            try
            {
                // Convert.ToInt32 throws on non-numeric or too-large text, which the catch turns
                // into the error colour.
                int year = Convert.ToInt32(tb.Text);
                if ((year > DateTime.Now.Year) | (year < 1900))
                {
                    throw new Exception();
                }
            }
            catch (Exception)
            {
                tb.ForeColor = _errorColor;
            }
        }

        private void ClearErrorInCell(string col, int i)
        {
            gdData.Rows[i].Cells[col].Appearance.ForeColor = _defaultColor;
            gdData.Rows[i].Cells[col].ToolTipText = string.Empty;
        }

        /// <summary>
        /// Wired to BeforeCellDeactivate, so DataChanged is raised whenever a data cell is about to
        /// lose activation.
        /// </summary>
        private void GdDataCellChange(object sender, EventArgs e)
        {
            EventsHelper.Fire(DataChanged);
        }

        private void MarkErrorInCell(string col, int idx, string msg)
        {
            gdData.Rows[idx].Cells[col].Appearance.ForeColor = _errorColor;
            gdData.Rows[idx].Cells[col].ToolTipText = msg;
        }

        /// <summary>
        /// Attaches the named value list to the header column as a drop-down list that always shows
        /// its button and displays item text rather than the stored unit key.
        /// </summary>
        private void SetColStyles(string colName)
        {
            gdHeader.DisplayLayout.ValueLists[colName].DisplayStyle = ValueListDisplayStyle.DisplayText;

            UltraGridColumn column1 = gdHeader.DisplayLayout.Bands[0].Columns[colName];
            column1.ButtonDisplayStyle = Infragistics.Win.UltraWinGrid.ButtonDisplayStyle.Always;
            column1.Style = Infragistics.Win.UltraWinGrid.ColumnStyle.DropDownList;
            column1.ValueList = gdHeader.DisplayLayout.ValueLists[colName];
        }

        /// <summary>
        ///     Sets the column format.
        /// </summary>
        private void SetColumnFormat()
        {
            // G is shown with two decimals and T with one. For example, 3.456 displays as 3.46 and
            // 12.34 as 12.3.
            string formatG = "0.00";
            string formatTemp = "0.0";

            UltraGridColumn tempColumn = gdData.DisplayLayout.Bands[0].Columns["T"];
            tempColumn.Format = formatTemp;

            UltraGridColumn gColumn = gdData.DisplayLayout.Bands[0].Columns["G"];
            gColumn.Format = formatG;
        }

        private void SetFixedWidtForCols(UltraGridBand band)
        {
            band.Columns[MonthColName].Width = _monthColWidth;
            band.Columns[TemperatureColName].Width = _dataColWidth;
            band.Columns[IrradiationColName].Width = _dataColWidth;
        }

        /// <summary>
        ///     Sets the irradiation units.
        /// </summary>
        private void SetIrradiationUnits()
        {
            // Returning here keeps repeated assignments from adding a second list with the same
            // name.
            if (gdHeader.DisplayLayout.ValueLists.Exists(IrradiationColName))
            {
                return;
            }

            gdHeader.DisplayLayout.ValueLists.Add(IrradiationColName);
            foreach (KeyValuePair<IrradiationImportUnit, string> pair in _irradiationUnits)
            {
                gdHeader.DisplayLayout.ValueLists[IrradiationColName].ValueListItems.Add(pair.Key, pair.Value);
            }
        }

        private void SetMonthCellBehaviour()
        {
            // Detaching before attaching keeps repeated SetData calls from subscribing the handler
            // twice, which would raise DataChanged twice per cell change.
            gdData.BeforeCellDeactivate -= GdDataCellChange;
            gdData.BeforeCellDeactivate += GdDataCellChange;

            // The month column is skipped by Tab and disabled in both grids, so months can only be
            // read.
            gdData.DisplayLayout.Bands[0].Columns[MonthColName].TabStop = false;
            gdData.DisplayLayout.Bands[0].Columns[MonthColName].CellActivation = Activation.Disabled;
            gdHeader.DisplayLayout.Bands[0].Columns[MonthColName].CellActivation = Activation.Disabled;
        }

        /// <summary>
        /// Puts the columns in the order Month, G, T, fixes their widths and sizes the grid to
        /// match: 2 * 130 + 55 + 2 = 317 pixels.
        /// </summary>
        private void SetOrderAndWith(UltraGrid grid)
        {
            int visiblePosition = 0;

            grid.DisplayLayout.Bands[0].Columns[MonthColName].Header.VisiblePosition = visiblePosition++;
            grid.DisplayLayout.Bands[0].Columns[IrradiationColName].Header.VisiblePosition = visiblePosition++;
            grid.DisplayLayout.Bands[0].Columns[TemperatureColName].Header.VisiblePosition = visiblePosition;

            UltraGridBand band = grid.DisplayLayout.Bands[0];
            SetFixedWidtForCols(band);

            grid.Width = (2 * _dataColWidth) + _monthColWidth + 2;
        }

        /// <summary>
        /// Header captions come from resources and are set only on gdHeader, because gdData hides
        /// its own column headers.
        /// </summary>
        private void SetStyles()
        {
            gdHeader.DisplayLayout.Bands[0].Columns[MonthColName].Header.Caption =
                Resources.DataImportView_SetStyles_Monat;
            gdHeader.DisplayLayout.Bands[0].Columns[IrradiationColName].Header.Caption =
                Resources.DataImportView_SetStyles_G_in;

            gdHeader.DisplayLayout.Bands[0].Columns[TemperatureColName].Header.Caption =
                Resources.DataImportView_SetStyles_T_in;

            SetColStyles(IrradiationColName);
            SetColStyles(TemperatureColName);

            gdHeader.DisplayLayout.Scrollbars = Scrollbars.None;
        }

        /// <summary>
        ///     Sets the temperature units.
        /// </summary>
        private void SetTempUnits()
        {
            if (gdHeader.DisplayLayout.ValueLists.Exists(TemperatureColName))
            {
                return;
            }

            gdHeader.DisplayLayout.ValueLists.Add(TemperatureColName);

            foreach (KeyValuePair<TemperatureUnit, string> pair in _tempUnits)
            {
                gdHeader.DisplayLayout.ValueLists[TemperatureColName].ValueListItems.Add(pair.Key, pair.Value);
            }
        }

        /// <summary>
        /// gdData gets its order and width on Load, while gdHeader gets them whenever Header is
        /// assigned.
        /// </summary>
        private void View_Load(object sender, EventArgs e)
        {
            SetOrderAndWith(gdData);
            SetStyles();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            EventsHelper.Fire(CancelClick);
        }

        /// <summary>
        /// Wired to button1. The OK click is reported as InputChanged.
        /// </summary>
        private void btnOk_Click(object sender, EventArgs e)
        {
            EventsHelper.Fire(InputChanged);
        }

        private void checkBox2_CheckedChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        ///     Handles the InitializeLayout event of the dataGrid control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs" /> instance containing the event data.</param>
        private void dataGrid_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            // gdData hides both band and column headers, so the captions shown above it come only
            // from gdHeader.
            e.Layout.Override.RowSelectors = DefaultableBoolean.False;
            e.Layout.Override.SelectTypeRow = SelectType.Single;
            e.Layout.Bands[0].HeaderVisible = false;
            e.Layout.Bands[0].ColHeadersVisible = false;

            AlignRight(e);
        }

        /// <summary>
        /// Raised when typed text cannot be stored in the cell. The cell is coloured as an error,
        /// the previous value is not restored, the grid's own error event is suppressed and edit
        /// mode is left.
        /// </summary>
        private void gdData_CellDataError(object sender, CellDataErrorEventArgs e)
        {
            gdData.ActiveCell.Appearance.ForeColor = _errorColor;
            e.RestoreOriginalValue = false;
            e.RaiseErrorEvent = false;
            e.StayInEditMode = false;

            gdData.ActiveCell.Refresh();
        }

        /// <summary>
        /// Handles other grid errors by colouring the active cell and leaving the event
        /// uncancelled.
        /// </summary>
        private void gdData_Error(object sender, ErrorEventArgs e)
        {
            gdData.ActiveCell.Appearance.ForeColor = _errorColor;
            e.Cancel = false;
        }


        /// <summary>
        /// Finds which drop-down changed by comparing the cell's value list with each named list.
        /// It then passes the selected item's stored value, the unit key, to the matching event.
        /// </summary>
        private void gdTableHeader_CellChange(object sender, CellEventArgs e)
        {
            if (e.Cell.Column.ValueList == gdHeader.DisplayLayout.ValueLists[TemperatureColName])
            {
                IValueList tempList = gdHeader.DisplayLayout.Bands[0].Columns[TemperatureColName].ValueList;
                EventsHelper.Fire(TempUnitChanged, tempList.GetValue(tempList.SelectedItemIndex));
            }

            if (e.Cell.Column.ValueList == gdHeader.DisplayLayout.ValueLists[IrradiationColName])
            {
                IValueList irradList = gdHeader.DisplayLayout.Bands[0].Columns[IrradiationColName].ValueList;
                EventsHelper.Fire(IrradiationUnitChanged, irradList.GetValue(irradList.SelectedItemIndex));
            }
        }

        /// <summary>
        /// Users cannot resize header columns, and widths are fixed so they line up with gdData.
        /// </summary>
        private void gdTableHeader_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            e.Layout.Override.RowSelectors = DefaultableBoolean.False;
            e.Layout.Override.SelectTypeRow = SelectType.Single;
            e.Layout.Override.AllowColSizing = AllowColSizing.None;
            AlignRight(e);

            UltraGridBand band = gdHeader.DisplayLayout.Bands[0];
            SetFixedWidtForCols(band);
        }

        private void tbBis_Leave(object sender, EventArgs e)
        {
            CheckYearValues(sender);
        }

        private void tbBis_TextChanged(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Runs on each key release in either year box. The text turns red whenever it does not
        /// parse as an integer, including when the box is empty; on Leave, CheckYearValues resets
        /// an empty box to the default colour.
        /// </summary>
        private void tbVonBis_KeyUp(object sender, KeyEventArgs e)
        {
            var tBox = (TextBox)sender;
            tBox.ForeColor = _defaultColor;

            var i = 0;
            bool result = int.TryParse(tBox.Text, out i);

            if (result)
            {
                tBox.ForeColor = _defaultColor;
                return;
            }

            tBox.ForeColor = _errorColor;
        }

        private void tbVon_Leave(object sender, EventArgs e)
        {
            CheckYearValues(sender);
        }

        #endregion

        #region designer

        /// <summary>
        /// Builds the controls and wires their handlers: button1 to OK, button2 to Cancel, the grid
        /// layout, error and cell events, the year boxes' KeyUp and Leave, and Load. Sizes,
        /// positions and texts come from the form's resources.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn1 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("T");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn2 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("G");
            Infragistics.Win.UltraWinDataSource.UltraDataColumn ultraDataColumn3 = new Infragistics.Win.UltraWinDataSource.UltraDataColumn("MonthVals");
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DataImportView));
            Infragistics.Win.Appearance appearance1 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand1 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn1 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MonthVals");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn2 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("G");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn3 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("T");
            Infragistics.Win.Appearance appearance2 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance3 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance4 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance5 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance6 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance7 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance8 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance9 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance10 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance11 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance12 = new Infragistics.Win.Appearance();
            Infragistics.Win.Appearance appearance13 = new Infragistics.Win.Appearance();
            Infragistics.Win.UltraWinGrid.UltraGridBand ultraGridBand2 = new Infragistics.Win.UltraWinGrid.UltraGridBand("Band 0", -1);
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn4 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("MonthVals");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn5 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("G");
            Infragistics.Win.UltraWinGrid.UltraGridColumn ultraGridColumn6 = new Infragistics.Win.UltraWinGrid.UltraGridColumn("T");
            this.backgroundWorker1 = new System.ComponentModel.BackgroundWorker();
            this.ultraDataSource1 = new Infragistics.Win.UltraWinDataSource.UltraDataSource(this.components);
            this.backgroundWorker2 = new System.ComponentModel.BackgroundWorker();
            this.button1 = new System.Windows.Forms.Button();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.tbDatasource = new System.Windows.Forms.TextBox();
            this.button2 = new System.Windows.Forms.Button();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.gdData = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.gdHeader = new Infragistics.Win.UltraWinGrid.UltraGrid();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.checkBox2 = new System.Windows.Forms.CheckBox();
            this.tbVon = new System.Windows.Forms.TextBox();
            this.tbBis = new System.Windows.Forms.TextBox();
            this.lbVon = new System.Windows.Forms.Label();
            this.lbBis = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.ultraDataSource1)).BeginInit();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.gdData)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.gdHeader)).BeginInit();
            this.groupBox5.SuspendLayout();
            this.SuspendLayout();
            // 
            // ultraDataSource1
            // 
            this.ultraDataSource1.Band.Columns.AddRange(new object[] {
            ultraDataColumn1,
            ultraDataColumn2,
            ultraDataColumn3});
            // 
            // button1
            // 
            resources.ApplyResources(this.button1, "button1");
            this.button1.Name = "button1";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.btnOk_Click);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.tbDatasource);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // tbDatasource
            // 
            resources.ApplyResources(this.tbDatasource, "tbDatasource");
            this.tbDatasource.Name = "tbDatasource";
            // 
            // button2
            // 
            resources.ApplyResources(this.button2, "button2");
            this.button2.Name = "button2";
            this.button2.UseVisualStyleBackColor = true;
            this.button2.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.gdData);
            this.groupBox4.Controls.Add(this.gdHeader);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // gdData
            // 
            appearance1.BackColor = System.Drawing.SystemColors.Window;
            appearance1.BorderColor = System.Drawing.SystemColors.InactiveCaption;
            this.gdData.DisplayLayout.Appearance = appearance1;
            ultraGridColumn1.Header.VisiblePosition = 0;
            ultraGridColumn2.Header.VisiblePosition = 1;
            ultraGridColumn3.Header.VisiblePosition = 2;
            ultraGridBand1.Columns.AddRange(new object[] {
            ultraGridColumn1,
            ultraGridColumn2,
            ultraGridColumn3});
            this.gdData.DisplayLayout.BandsSerializer.Add(ultraGridBand1);
            this.gdData.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            this.gdData.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.False;
            appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder;
            appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
            appearance2.BorderColor = System.Drawing.SystemColors.Window;
            this.gdData.DisplayLayout.GroupByBox.Appearance = appearance2;
            appearance3.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gdData.DisplayLayout.GroupByBox.BandLabelAppearance = appearance3;
            this.gdData.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid;
            appearance4.BackColor = System.Drawing.SystemColors.ControlLightLight;
            appearance4.BackColor2 = System.Drawing.SystemColors.Control;
            appearance4.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance4.ForeColor = System.Drawing.SystemColors.GrayText;
            this.gdData.DisplayLayout.GroupByBox.PromptAppearance = appearance4;
            appearance5.BackColor = System.Drawing.SystemColors.Window;
            appearance5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.gdData.DisplayLayout.Override.ActiveCellAppearance = appearance5;
            appearance6.BackColor = System.Drawing.SystemColors.Highlight;
            appearance6.ForeColor = System.Drawing.SystemColors.HighlightText;
            this.gdData.DisplayLayout.Override.ActiveRowAppearance = appearance6;
            this.gdData.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted;
            this.gdData.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted;
            appearance7.BackColor = System.Drawing.SystemColors.Window;
            this.gdData.DisplayLayout.Override.CardAreaAppearance = appearance7;
            appearance8.BorderColor = System.Drawing.Color.Silver;
            appearance8.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter;
            this.gdData.DisplayLayout.Override.CellAppearance = appearance8;
            this.gdData.DisplayLayout.Override.CellPadding = 0;
            appearance9.BackColor = System.Drawing.SystemColors.Control;
            appearance9.BackColor2 = System.Drawing.SystemColors.ControlDark;
            appearance9.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element;
            appearance9.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal;
            appearance9.BorderColor = System.Drawing.SystemColors.Window;
            this.gdData.DisplayLayout.Override.GroupByRowAppearance = appearance9;
            resources.ApplyResources(appearance10, "appearance10");
            this.gdData.DisplayLayout.Override.HeaderAppearance = appearance10;
            this.gdData.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand;
            appearance11.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(238)))), ((int)(((byte)(244)))), ((int)(((byte)(248)))));
            this.gdData.DisplayLayout.Override.RowAlternateAppearance = appearance11;
            appearance12.BackColor = System.Drawing.SystemColors.Window;
            appearance12.BorderColor = System.Drawing.Color.Silver;
            this.gdData.DisplayLayout.Override.RowAppearance = appearance12;
            appearance13.BackColor = System.Drawing.SystemColors.ControlLight;
            this.gdData.DisplayLayout.Override.TemplateAddRowAppearance = appearance13;
            resources.ApplyResources(this.gdData, "gdData");
            this.gdData.Name = "gdData";
            this.gdData.SyncWithCurrencyManager = false;
            this.gdData.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.dataGrid_InitializeLayout);
            this.gdData.Error += new Infragistics.Win.UltraWinGrid.ErrorEventHandler(this.gdData_Error);
            this.gdData.CellDataError += new Infragistics.Win.UltraWinGrid.CellDataErrorEventHandler(this.gdData_CellDataError);
            // 
            // gdHeader
            // 
            ultraGridColumn4.Header.VisiblePosition = 0;
            ultraGridColumn5.Header.VisiblePosition = 1;
            ultraGridColumn6.Header.VisiblePosition = 2;
            ultraGridBand2.Columns.AddRange(new object[] {
            ultraGridColumn4,
            ultraGridColumn5,
            ultraGridColumn6});
            this.gdHeader.DisplayLayout.BandsSerializer.Add(ultraGridBand2);
            resources.ApplyResources(this.gdHeader, "gdHeader");
            this.gdHeader.Name = "gdHeader";
            this.gdHeader.SyncWithCurrencyManager = false;
            this.gdHeader.InitializeLayout += new Infragistics.Win.UltraWinGrid.InitializeLayoutEventHandler(this.gdTableHeader_InitializeLayout);
            this.gdHeader.CellChange += new Infragistics.Win.UltraWinGrid.CellEventHandler(this.gdTableHeader_CellChange);
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.checkBox2);
            this.groupBox5.Controls.Add(this.tbVon);
            this.groupBox5.Controls.Add(this.tbBis);
            this.groupBox5.Controls.Add(this.lbVon);
            this.groupBox5.Controls.Add(this.lbBis);
            resources.ApplyResources(this.groupBox5, "groupBox5");
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.TabStop = false;
            // 
            // checkBox2
            // 
            resources.ApplyResources(this.checkBox2, "checkBox2");
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.UseVisualStyleBackColor = true;
            this.checkBox2.CheckedChanged += new System.EventHandler(this.checkBox2_CheckedChanged);
            // 
            // tbVon
            // 
            resources.ApplyResources(this.tbVon, "tbVon");
            this.tbVon.Name = "tbVon";
            this.tbVon.KeyUp += new System.Windows.Forms.KeyEventHandler(this.tbVonBis_KeyUp);
            this.tbVon.Leave += new System.EventHandler(this.tbVon_Leave);
            // 
            // tbBis
            // 
            resources.ApplyResources(this.tbBis, "tbBis");
            this.tbBis.Name = "tbBis";
            this.tbBis.TextChanged += new System.EventHandler(this.tbBis_TextChanged);
            this.tbBis.KeyUp += new System.Windows.Forms.KeyEventHandler(this.tbVonBis_KeyUp);
            this.tbBis.Leave += new System.EventHandler(this.tbBis_Leave);
            // 
            // lbVon
            // 
            resources.ApplyResources(this.lbVon, "lbVon");
            this.lbVon.Name = "lbVon";
            // 
            // lbBis
            // 
            resources.ApplyResources(this.lbBis, "lbBis");
            this.lbBis.Name = "lbBis";
            // 
            // DataImportView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.groupBox5);
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.button2);
            this.Controls.Add(this.button1);
            this.Name = "DataImportView";
            resources.ApplyResources(this, "$this");
            this.Load += new System.EventHandler(this.View_Load);
            ((System.ComponentModel.ISupportInitialize)(this.ultraDataSource1)).EndInit();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.gdData)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.gdHeader)).EndInit();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
