/*
 * Edits one MPP tracker of an inverter in a single-row grid: the string count, the modules in
 * series, a choice from a list of valid combinations and, for IsAnlagenWr inverters, the module
 * area the tracker is wired to. PrepareVerschaltung must run first. It stores the tracker,
 * inverter, system and container, builds the validation object, adds the columns, fills row 0 and
 * attaches the grid events. Cell and combo handlers write user changes into the stored MPPTracker
 * or WrObj and then notify the container. The shared muteTheEvent flag stops handlers from
 * reacting to values the code writes itself.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Inverter
{
    class ManuelleEingabe: InverterVSGrid
    {
        /// <summary>
        /// Module areas connected to the inverter, loaded in PrepareVerschaltung; the column-8
        /// combo is built from its BezeichnerListe, so a combo index is also an index into this
        /// list.
        /// </summary>
        private ModuleAreaList areaList;
        /// <summary>
        /// Supplies the green or orange state for the status icon and the list of valid
        /// combinations for column 6.
        /// </summary>
        private ValidationMppTracker msValidationLamda;
        /// <summary>
        /// Holds the same MPPTracker reference that was passed in, so edits through it change the
        /// caller's tracker directly; RefreshForm reads its counts back from here.
        /// </summary>
        private MPPTracker mpptCopy;
        private WrObj objInv;
        private PvSystem pvSystem;
        private IVerschaltungsContainer container;
        /// <summary>
        /// Set to true while code writes cells or swaps combo data, so handlers do not treat those
        /// writes as user edits; every path that sets it must clear it again.
        /// </summary>
        private bool muteTheEvent;


       
        /// <summary>
        /// Leaves the grid without columns or rows; PrepareVerschaltung builds them.
        /// </summary>
        public ManuelleEingabe(VerschaltungsListe verschaltungsListe, ModuleAreaList anlagenFelder) : base(verschaltungsListe, anlagenFelder)
        {
        }

        /// <summary>
        /// Redraws only the status icon from the current validation state; calling it before
        /// PrepareVerschaltung fails because msValidationLamda is still null.
        /// </summary>
        public void EinVSinGridMP()
        {
            Rows[0].Cells[0].Value = Icon(msValidationLamda.IsGreen(), msValidationLamda.IsOrange());
        }

        /// <summary>
        /// Expects a fresh grid, because it appends columns and attaches handlers without removing
        /// earlier ones. Column indexes used throughout are 0 icon, 1 MPP name, 2 strings, 3 label,
        /// 4 in series, 5 label, 6 combination combo, 7 module icon, 8 area combo.
        /// </summary>
        public void PrepareVerschaltung(MPPTracker mpptInverter, WrObj objectInverter, PvSystem pvSystemInverter, IVerschaltungsContainer containerInverter)
        {
            // Muted for the whole setup so filling cells 2 and 4 does not reach
            // InverterVSGrid_CellValueChanged and NewWert.
            muteTheEvent = true;
            areaList = ModelClass.MyDBData.AreaList(objectInverter.ConnectedModulAreaIDs);
            msValidationLamda = new ValidationMppTracker(objectInverter, mpptInverter, ModelClass.MyDBData.Area(mpptInverter.ModuleAreaID));

            this.mpptCopy = mpptInverter;
            this.objInv = objectInverter;
            this.pvSystem = pvSystemInverter;
            this.container = containerInverter;

            this.EditingControlShowing += this.InverterVSGrid_EditingControlShowing;
            this.CellValueChanged += this.InverterVSGrid_CellValueChanged;

            this.ForeColor = SystemColors.ControlDarkDark;


            // The inverter is read back from the grid Tag by GridKonfig.GridTag and by
            // CellCombobox_Change2.
            Tag = objectInverter;

            Columns.Add(GridColumn(true, IconColumnWidth, true)); // Control icon

            var columnStrings = GridColumn(true, 40);
            columnStrings.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;

            Columns.Add(columnStrings);  // strings

            var strXSerie = GridColumn(false, 30);
            strXSerie.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            Columns.Add(strXSerie);

            var columnAnzahl = GridColumn(true, 40);
            columnAnzahl.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            Columns.Add(columnAnzahl); // number in string

            var xSerielle = GridColumn(false, 30);
            xSerielle.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            Columns.Add(xSerielle);

            var MPPTanzahl = GridColumn(true, 40);
            MPPTanzahl.AutoSizeMode= DataGridViewAutoSizeColumnMode.AllCells;
            Columns.Add(MPPTanzahl); // number of parallel

            // Free combinations are offered when the tracker is already free or the inverter
            // allows a free MPP for this area; the same test is repeated when the dropdown opens.
            var free = mpptInverter.IsFree || objectInverter.FreeMPPIsAllowed(mpptInverter.ModuleAreaID);
            var bezeichnung = GridColumn(23, 200, msValidationLamda.ValidCombinations(free));

            Columns.Add(bezeichnung);

            // Columns 7 and 8 exist only for this kind of inverter, so cell 8 and the column-8
            // handler apply only then.
            if (objectInverter.IsAnlagenWr)
            {
                Columns.Add(GridColumn(true, 10, false)); // Icon of modul

                Columns.Add(GridColumn(200, 200, areaList.BezeichnerListe)); // Feldbezeichnungen vde
            }


            // Exactly one row; every handler addresses Rows[0].
            Rows.Clear();
            RowCount = 1;

            var dataGridViewRow = Rows[0];
            dataGridViewRow.DefaultCellStyle.ForeColor = SystemColors.ControlDarkDark;
            dataGridViewRow.DefaultCellStyle.SelectionForeColor = dataGridViewRow.DefaultCellStyle.ForeColor;

            SetCellEx(Rows[0].Cells[0], Icon(msValidationLamda.IsGreen(), msValidationLamda.IsOrange()), mpptInverter.MppTrackerId, 1);
            Rows[0].Cells[0].ToolTipText = Resources.RS_Anlage_prüfen;

            SetCellEx(Rows[0].Cells[1], string.Format("MPP {0}", mpptInverter.MPPBezeichner), 0);
            // The tracker is passed with the value here; Cell_ValueChanged later reads it back
            // from this cell's Tag.
            SetCellEx(Rows[0].Cells[2], mpptInverter.Strings, mpptInverter);
            // Chooses the singular label when there is exactly one string, the plural otherwise.
            SetCellEx(Rows[0].Cells[3], (mpptInverter.Strings == 1 ? Resources.RS_String : Resources.RS_Strings) + @"  x");

            SetCellEx(Rows[0].Cells[4], mpptInverter.NumberInSeries, mpptInverter);
            SetCellEx(Rows[0].Cells[5], Resources.RS_ModuleInReihe);


            if (objectInverter.IsAnlagenWr)
            {
                SetCellEx(Rows[0].Cells[8], areaList.Bezeichner(mpptInverter.ModuleAreaID));
            }

            Height = 22;

            muteTheEvent = false;
        }

      
        /// <summary>
        /// Runs when the column-6 dropdown opens and reloads its items from the current validation,
        /// so the list matches the tracker's present counts. Each early return clears the mute flag
        /// first, or all later events would be ignored.
        /// </summary>
        private void CellCombobox_Change(object sender, EventArgs e)
        {
            if (muteTheEvent)
            {
                return;
            }
            muteTheEvent = true;
            var combo = (DataGridViewComboBoxEditingControl) sender;
           

            if (combo.EditingControlDataGridView.CurrentCell.ColumnIndex != 6)
            {
                muteTheEvent = false;
                return;
            }

            if (combo.SelectedItem == null)
            {
                muteTheEvent = false;
                return; // bisher Wert passt nicht zur combobox
            }

            var myGrid = new GridKonfig(combo.EditingControlDataGridView, 6, 0);
            var objectInverter = myGrid.GridTag<QuareTix.PV.Main.Inverter.WrObj>();

            var free = mpptCopy.IsFree || objectInverter.FreeMPPIsAllowed(mpptCopy.ModuleAreaID);
            combo.DataSource = msValidationLamda.ValidCombinations(free);
            
            (combo.EditingControlDataGridView.Rows[0].Cells[6] as DataGridViewComboBoxCell).DataSource = combo.DataSource;
            muteTheEvent = false;
        }

        /// <summary>
        /// DataGridView reuses its editing ComboBox across edits, so each handler is removed before
        /// it is added; delegates for the same method and target compare equal, so at most one copy
        /// stays attached.
        /// </summary>
        private void InverterVSGrid_EditingControlShowing(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (!(e.Control is ComboBox))
            {
                return;
            }

            var combo = e.Control as ComboBox;
            var grid = sender as DataGridView;
            if (combo != null && grid.CurrentCell.ColumnIndex == 6)
            {
                

                combo.DropDown -= new EventHandler(CellCombobox_Change);
                combo.DropDown += new EventHandler(CellCombobox_Change);

                combo.SelectedValueChanged -= new EventHandler(this.Cell_ValueChanged);
                combo.SelectedValueChanged += new EventHandler(this.Cell_ValueChanged);
            }

            if (combo != null && grid.CurrentCell.ColumnIndex == 8)
            {
                combo.SelectedValueChanged -= new EventHandler(this.CellCombobox_Change2);
                combo.SelectedValueChanged += new EventHandler(this.CellCombobox_Change2);
            }

           
        }

        /// <summary>
        /// Applies a pick from the column-6 combo. The Focused test ignores selection changes not
        /// made in the focused control, such as those caused by the DataSource reset in
        /// CellCombobox_Change.
        /// </summary>
        private void Cell_ValueChanged(object sender, EventArgs e)
        {
            if (muteTheEvent)
            {
                return;
            }
            if (sender is Control)
            {
                if (!(sender as Control).Focused)
                {
                    return;
                }
            }


            if (!(sender is DataGridViewComboBoxEditingControl))  return;

            var combo = (DataGridViewComboBoxEditingControl)sender;

            if (combo.EditingControlDataGridView.CurrentCell.ColumnIndex != 6)
            {
                return;
            }

            if (combo.SelectedItem == null)
                return; // bisher Wert passt nicht zur combobox

            var myGrid = new GridKonfig(combo.EditingControlDataGridView, 6, 0);
            var objectInverter = myGrid.GridTag<QuareTix.PV.Main.Inverter.WrObj>();
            var currMPPT = myGrid.Grid.Rows[0].Cells[2].Tag as MPPTracker;
            if (myGrid.Column.Index != 6)
            {
                return;
            }

            var strValue = combo.SelectedItem.ToString();
            // The special entry opens the full edit dialog instead of applying a combination; the
            // cells and container are refreshed only when the dialog returns OK.
            if (strValue == Resources.RS_Weitere_Verschaltungen)
            {
                
                var fvEdit = new GUI.FormVSedit(currMPPT, objectInverter, pvSystem, this.areaList.AreaList(objectInverter.ConnectedModulAreaIDs));
                if (fvEdit.ShowDialog() == DialogResult.OK)
                {
                    RefreshForm();
                    this.container.LoadPruefung();
                    this.container.ChangedVerschaltung();
                }
            }
            else
            {
                // Unlike the dropdown list, this test does not also consider currMPPT.IsFree.
                var free = objectInverter.FreeMPPIsAllowed(currMPPT.ModuleAreaID);

                // SetMPP returns false when it does not apply the text, and then nothing is
                // refreshed.
                if (currMPPT.SetMPP(strValue, free))
                {
                    RefreshForm();
                    this.container.LoadPruefung();
                    this.container.ChangedVerschaltung();
                }
            }
        }


        /// <summary>
        /// Copies the tracker's counts into cells 2 and 4 under the mute flag, so these writes do
        /// not run NewWert again.
        /// </summary>
        private void RefreshForm()
        {
            this.muteTheEvent = true;
            Rows[0].Cells[2].Value = mpptCopy.Strings;
            Rows[0].Cells[4].Value = mpptCopy.NumberInSeries;
            this.muteTheEvent = false;
        }
      

        /// <summary>
        /// Moves the tracker to the module area chosen in column 8.
        /// </summary>
        private void CellCombobox_Change2(object sender, EventArgs e)
        {
            if (muteTheEvent)
            {
                return;
            }

            var combo = (DataGridViewComboBoxEditingControl) sender;
           

    
            if (combo.SelectedItem == null)
                return; // bisher Wert passt nicht zur combobox


            DataGridView dataGridView = combo.EditingControlDataGridView;
            int colIndex = dataGridView.CurrentCell.ColumnIndex;
            if (colIndex != 8)
            {
                return;
            }

            WrObj localInv = dataGridView.Tag as WrObj;

            // The selected index maps to areaList because column 8 was filled from
            // areaList.BezeichnerListe in the same order.
            var chosenMPPTFeldID = areaList[combo.SelectedIndex].ModulfeldId;

            if (mpptCopy.ModuleAreaID == chosenMPPTFeldID)
            {
                return;
            }


         


            // When this tracker is the only one on its current area, the tracker on the chosen
            // area takes the old area, so the two swap. Example: A on area 1, B on area 2, A set
            // to 2; B moves to 1 and A to 2.
            if (localInv.MppCount(mpptCopy.ModuleAreaID) == 1)
            {
                var thisMppt = localInv.MPPForModulArea(chosenMPPTFeldID);
                thisMppt.ModuleAreaID = mpptCopy.ModuleAreaID;
            }
              
            mpptCopy.ModuleAreaID = chosenMPPTFeldID;

            // Runs after both area IDs are set, so it sees the new assignment.
            localInv.AngleichenMppListe();


            // Calls LoadTable here, while the count and combination paths call LoadPruefung.
            this.container.LoadTable();
            this.container.ChangedVerschaltung();
        }

        /// <summary>
        /// Handles typed edits in column 2 (strings) or 4 (in series); any other column is ignored.
        /// </summary>
        private void InverterVSGrid_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            if (muteTheEvent)
            {
                return;
            }

         
            if (e.ColumnIndex!=2 && e.ColumnIndex!=4) return;

            WrObj localInv = objInv;
            GridKonfig myGrid = new GridKonfig(sender, e);
            bool strings = e.ColumnIndex == 2;
            bool free = localInv.FreeMPPIsAllowed(mpptCopy.ModuleAreaID);
            // When NewWert rejects the value, the cell is set back to the tracker's current count
            // under the mute flag, and the container is not notified.
            if (!mpptCopy.NewWert(strings, myGrid.Value,free))
            {
                muteTheEvent = true;
                myGrid.Cell.Value = strings ? mpptCopy.Strings : mpptCopy.NumberInSeries;
                muteTheEvent = false;
                return;
            }
            
            this.container.LoadPruefung();
            this.container.ChangedVerschaltung();
        }
    }
}
