/*
 * Builds a five-column table with one row per module area: a read-only leading column, the
 * editable area name, the used module count, an info icon and the module name with its kWp. The
 * name cell and info cell carry the ModuleArea as tag. Ending a name edit writes the text back
 * into that ModuleArea and refreshes the page through the view stored by FillModTab. Clicking the
 * info icon opens the module edit view for that area's module.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

using QuareTix.Common;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.Inverter
{
    internal class ModuleAreaGrid : MpptGrid
    {
        private IInverterView inverterView;

        /// <summary>
        /// The base gets null lists, which only its own click handler uses, and that handler is
        /// unhooked when the table is built.
        /// </summary>
        public ModuleAreaGrid()
            : base(null, null)
        {
        }

        /// <summary>
        /// erstellt die Modul Flaechenliste
        /// </summary>
        /// <param name="a">ist ein Objekt vom Typ ModuleAreaList, davon werden Spalten erstellt</param>
        public void CreateEmptyModuleAreaTable(ModuleAreaList a)
        {
            // Ueberschreibt die base _CellMouseClick.
            CellMouseClick -= _CellMouseClick;
            CellMouseClick += ModulflaechenNameMouseClick;
            CellEndEdit += ModulflaechenNameCellEndEdit;
            CellBeginEdit += ModulflaechenNameCellBeginEdit;
            ColumnWidthChanged += ModulflaechenWidthChanged;
            DefaultCellStyle.ForeColor = SystemColors.ControlDarkDark;
            DefaultCellStyle.BackColor = ColorsPV.Instance.BackGround;
            // Selection colours equal the normal colours, so a selected cell looks the same as an
            // unselected one.
            DefaultCellStyle.SelectionForeColor = DefaultCellStyle.ForeColor;
            DefaultCellStyle.SelectionBackColor = DefaultCellStyle.BackColor;

            // keine Edit Spalte
            Columns.Add(CreateColumnsDefault(true, ColumnWidthDelete, false));

            // Modulflaechenname Spalte
            DataGridViewColumn modulFlaechenNameColumn = CreateColumnsDefault(false, ColumnWidthModulFlachenName, false);
            // The width follows the longest name, but ModulflaechenWidthChanged caps it at 250 px.
            modulFlaechenNameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            modulFlaechenNameColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            modulFlaechenNameColumn.DefaultCellStyle.SelectionForeColor = SystemColors.ControlDarkDark;
            modulFlaechenNameColumn.DefaultCellStyle.SelectionBackColor = ColorsPV.Instance.BackGround;
            Columns.Add(modulFlaechenNameColumn);

            // Anzahl Spalte
            DataGridViewColumn anzahlSpalte = CreateColumnsDefault(false, 40, false);
            anzahlSpalte.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
            Columns.Add(anzahlSpalte);

            // Info spalte
            Columns.Add(CreateColumnsDefault(true, 20, true));

            // Module Choise Spalte
            DataGridViewColumn modulSpalte = CreateColumnsDefault(true, ColumnWidthComboBox - ColumnWidthModulFlachenName, false);
            modulSpalte.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft;
            Columns.Add(modulSpalte);

            // Zeilen loeschen, neu zeichnen
            Rows.Clear();
            // RowCount creates empty rows that the loop then fills by list position.
            RowCount = a.Count;
            foreach (ModuleArea ma in a)
            {
                // IndexOf returns the first matching entry, so a ModuleArea listed twice fills the
                // same row twice and leaves a later row blank.
                int theRow = a.IndexOf(ma);
                DataGridViewRow theDataGridRow = Rows[theRow];

                // Modulflaeche tag 
                theDataGridRow.Tag = ma;

                // This tag is what lets the name cell be edited and lets
                // ModulflaechenNameCellEndEdit find the ModuleArea.
                SetCellTextModulList(theDataGridRow.Cells[1], ma.ModulflaechenName, ma);
                // The count cell gets no tag, so although its column is writable,
                // ModulflaechenNameCellBeginEdit cancels any edit; alignment 2 means
                // right-aligned.
                SetCell(theDataGridRow.Cells[2], ma.UsedModulAnzahl + string.Empty, 2);
                SetCell(theDataGridRow.Cells[3], Images.meldungen_infoDisabled, ma, 2);
                theDataGridRow.Cells[3].ToolTipText = Properties.Resources.RS_Modul_anzeigen;
                // An area whose module is named M and whose GeneratorleistungText is 5,2 shows "M
                // (5,2 kWp)".
                SetCellTextUniversalModulList(theDataGridRow.Cells[4], string.Format("{0} ({1} kWp)", ma.Modul.Name, ma.GeneratorleistungText));
            }

            // At 22 px per row, three areas give a 66 px grid; the base hides scroll bars, so
            // every row must fit.
            this.Height = 22 * RowCount;
        }

        public void FillModTab(IInverterView inverterView, ModuleAreaList a)
        {
            // This field must be set before a name edit ends, because the end-edit handler calls
            // UpdatePage on it.
            this.inverterView = inverterView;
            CreateEmptyModuleAreaTable(a);
        }

        /// <summary>
        /// Pack in das Cell der Module Area die Neue Modulflaechen name ein!
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ModulflaechenNameCellEndEdit(object sender, DataGridViewCellEventArgs e)
        {
            var konf = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);

            // Only the tagged name cell can reach the end of an edit, so its tag is always the
            // ModuleArea.
            konf.CellTag<ModuleArea>().ModulflaechenName = konf.Value;
            inverterView.UpdatePage();
        }

        private void ModulflaechenNameCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            var konf = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
            // Editing is allowed only in cells that carry a tag.
            e.Cancel = !konf.HasTag;
        }

        private void ModulflaechenNameMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var konfig = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
            if (konfig.NotValid) return;

            // Parameter Seite
            if (e.ColumnIndex != 3) return;

            // Modulleistung oeffnen, der Type aendern
            var view = new PVDBViewLoader();
            view.LoadPVModuleEditView(true, konfig.CellTag<ModuleArea>().ModulId);
        }

        private void ModulflaechenWidthChanged(object sender, DataGridViewColumnEventArgs e)
        {
            // Only the name column is limited.
            if (e.Column.Index != 1) return;

            if (e.Column.Width > 250)
            {
                // Auto-size is switched off first; in AllCells mode the width would be recomputed
                // from the content. For example, a 300 px width becomes 250 px.
                e.Column.AutoSizeMode = DataGridViewAutoSizeColumnMode.None;
                e.Column.Width = 250;
            }
        }
    }
}
