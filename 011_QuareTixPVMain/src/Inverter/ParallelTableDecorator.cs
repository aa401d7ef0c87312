/*
 * Builds a one-row grid whose columns depend on two flags. A description column always comes
 * first. When druckmodus is set, a label column and a combo box for the inverter's parallel mode
 * follow; when hideAuslegung is set, a link column is added, and a filler column closes the row.
 * The chosen column indexes are kept in a ParallelTableKonfig in the grid's Tag, where both event
 * handlers read them back. Changing the combo value updates the inverter's parallel selection and
 * makes the container reload; clicking the link opens a download address for the inverter.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    class ParallelTableDecorator : EasyGridDecorator
    {
        private IVerschaltungsContainer updateTable;
        /// <summary>
        /// True while InitParallelTable fills cells, so the value-changed handler ignores the
        /// changes that setup itself causes.
        /// </summary>
        private bool load;

        public ParallelTableDecorator(VerschaltungsListe vsList, ModuleAreaList arealist)
            : base(vsList, arealist)
        {
            
        }

        public void InitParallelTable(WrObj selectedWr, bool druckmodus, bool hideAuslegung, IVerschaltungsContainer pvContainer)
        {
            updateTable = pvContainer;
            load = true;
            var gridTag = new ParallelTableKonfig();
            // Index 2 because column 0 is the description and column 1 the label. A value of -1
            // marks the combo column as absent.
            gridTag.ParallelCol = druckmodus ? 2 : -1;
            // The link column follows the combo column (index 3) or comes right after the
            // description (index 1). It is -1 when the column is not built.
            gridTag.SpezielleRegelCol = hideAuslegung ? (druckmodus) ? 3 : 1 : -1;
            CellPainting -= gridControl_CellPainting;

            CellMouseClick += gridControl_CellMouseClick;
            Tag = gridTag;

            CellValueChanged += gridControl_CellValueChanged;

            ///Beschreibungsspalten wird immer angezeigt
            Columns.Add(GetDataColumn(true, BDEW_WIDTH, false));

            var str = "";
            DataGridViewColumn col;
            if (druckmodus)
            {
                
                col = GetDataColumn(true, 70, false);
                col.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells;
                Columns.Add(col);

                var inverter = selectedWr.Inverter;
                var parallelListTagObj = new ParallelComboBoxWrapper(inverter.NumberOfMpPs, selectedWr.ConnectedModulAreaIDs.Count, inverter.ParallelMode);
                var parallelListe = parallelListTagObj.GetAuswahlListe();
                // Preselects the list entry at the wrapper's current selection index for this
                // inverter.
                str = parallelListe[parallelListTagObj.GetCurrentSelectionIndex(selectedWr)];
                var attempts = inverter.DbInverter.Anzahl_MPP_Tracker;
                // Both widths scale with the inverter's Anzahl_MPP_Tracker value. For example, 2
                // trackers give 100 and 80.
                var parallelCol = GetComboBoxColumn(attempts * 50, attempts * 40, parallelListe);
                // The wrapper is kept on the column so the change handler can read it back through
                // ColumnTag.
                parallelCol.Tag = parallelListTagObj;
                Columns.Add(parallelCol);
            }
            if (hideAuslegung)
            {
                col = GetLinkColumn(true, 150);
                var linkCell = new DataGridViewLinkCell
                    {
                        ActiveLinkColor = Color.FromArgb(41, 105, 163),
                        LinkColor = Color.FromArgb(41, 105, 163),
                        VisitedLinkColor = Color.FromArgb(41, 105, 163),
                        LinkBehavior = LinkBehavior.AlwaysUnderline
                    };
                col.CellTemplate = linkCell;
                Columns.Add(col);
            }

            // Sums every column after the description column, so the filler column gets what
            // remains of WIDTH + W25.
            var width = 0;
            for (var i = 1; i < Columns.Count; i++)
            {
                width += Columns[i].Width;
            }
            Columns.Add(GetDataColumn(true, WIDTH + W25 - width, false));

            Rows.Clear();
            RowCount = 1;
            var row = Rows[0];
            row.DefaultCellStyle.BackColor = Color.FromArgb(243, 248, 252);
            row.DefaultCellStyle.ForeColor = Color.FromArgb(41, 105, 163);
            row.DefaultCellStyle.Font = GuiConfig.Instance.AlsavexFont;
            row.DefaultCellStyle.SelectionForeColor = row.DefaultCellStyle.ForeColor;
            row.DefaultCellStyle.SelectionBackColor = row.DefaultCellStyle.BackColor;

            if (druckmodus)
            {
                SetCellValue(Rows[0].Cells[1], Resources.RS_Betriebsart + ":");

                // The inverter passed here is what the handlers later read back through
                // CellTag<WrObj>.
                SetCellValue(Rows[0].Cells[gridTag.ParallelCol], str, selectedWr);
            }

            if (hideAuslegung)
            {
                SetCellValue(Rows[0].Cells[gridTag.SpezielleRegelCol], Resources.RS_Spezielle_Auslegungsregel, selectedWr, 0);
            }
            Height = 22;
            // Cleared only after all cells are set, so user edits from now on reach the change
            // handler.
            load = false;
        }       

        /// <summary>
        /// Acts only on clicks inside the link column, and does nothing if that column was not
        /// built.
        /// </summary>
        void gridControl_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            var easygrid = new GridKonfig(sender, e.ColumnIndex, e.RowIndex);
            var gridTag = easygrid.GridTag<ParallelTableKonfig>();
            if (gridTag.SpezielleRegelCol == -1)
            {
                return;
            }
            if (e.ColumnIndex != gridTag.SpezielleRegelCol)
            {
                return;
            }
            var cellTag = easygrid.CellTag<WrObj>();
            var link = LocalizeLink(cellTag.Inverter.DbInverter.UpdatedBy);
            // An empty link opens nothing. Otherwise the link is joined to ConfigInfo.DownloadLink
            // and passed to Process.Start.
            if (!link.Equals(string.Empty))
            System.Diagnostics.Process.Start(System.IO.Path.Combine(ConfigInfo.DownloadLink, link));

        }

        private string LocalizeLink(string link)
        {
            if (!Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName.Equals(""))
            {
                link = link.Replace("", "");
            }
            return link;
        }

        void gridControl_CellValueChanged(object sender, DataGridViewCellEventArgs e)
        {
            var gridConfig = new GridKonfig(sender, e);
            var gridTag = gridConfig.GridTag<ParallelTableKonfig>();
            // Changes made during setup are ignored, as are grids without a combo column and edits
            // in other columns.
            if (load)
            {
                return;
            }
            if (gridTag.ParallelCol == -1)
            {
                return;
            }
            if (e.ColumnIndex != gridTag.ParallelCol)
            {
                return;
            }
            var parallelComboBoxWrapper = gridConfig.ColumnTag<ParallelComboBoxWrapper>();
            var liste = ((DataGridViewComboBoxCell)gridConfig.Cell).DataSource as List<string>;
            // Maps the chosen text back to its position in the combo's own list. The wrapper then
            // applies that index to the inverter stored in the cell tag.
            var actualIndex = liste.IndexOf((string)gridConfig.Value);
            // If the wrapper reports no change, the container is neither reloaded nor notified.
            if (!parallelComboBoxWrapper.ChangeParallelSelectionIndex(gridConfig.CellTag<WrObj>(), actualIndex))
            {
                return;
            }
            // The container's table is reloaded first, then the changed wiring is signalled.
            updateTable.LoadTable();
            updateTable.ChangedVerschaltung();
        }

       
    }

    /// <summary>
    /// Column indexes shared between setup and the handlers through the grid's Tag. A value of -1
    /// means the column does not exist.
    /// </summary>
    public class ParallelTableKonfig
    {
        /*Gridconfiguration*/
        public int ParallelCol;
        public int SpezielleRegelCol;
    }
}
