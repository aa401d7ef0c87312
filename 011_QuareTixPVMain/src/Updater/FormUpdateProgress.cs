/*
 * Shows a non-modal progress window that lists update entries in a read-only grid while a spinning
 * indicator runs, then switches to a finished state. The constructor builds the table columns with
 * a leading counter column. Callers then call _ShowDialog, add rows through AddUpdateInfos, and
 * end with UpdateTerminated, which shows the OK button and enables copying. Each added row
 * restripes the whole grid and pumps pending window messages so the form keeps repainting between
 * calls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using Infragistics.Win.UltraWinGrid;

namespace QuareTix.PV.Main.Updater
{
    public partial class FormUpdateProgress : Form, QuareTix.PV.Contracts.IDBUpdateProgress
    {
        public bool IsDialogVisible { get; set; } = false;
        private readonly DataTable m_Schedules = new DataTable();
        private Color m_StripedTableColor;
        private Color m_SelectionColor;

        /// <summary>
        /// The caller's columns list is changed in place, because the counter header is inserted at
        /// index 0. visibleColumns counts from that counter column: with three names and
        /// visibleColumns 2, only the counter and the first name stay visible.
        /// </summary>
        public FormUpdateProgress(List<string> columns, int visibleColumns, Color aStripedTable, Color aSelection)
        {
            InitializeComponent();
            m_StripedTableColor = aStripedTable;
            m_SelectionColor = aSelection;
            columns.Insert(0, Properties.Resources.RS_Anzahl);
            foreach (var column in columns)
            {
                m_Schedules.Columns.Add(column);
            }
            // The table is bound before the loop because the band's columns come from the bound
            // table.
            this.ugSchedules.DataSource = m_Schedules;
            for (int i = visibleColumns; i < m_Schedules.Columns.Count; i++)
            {
                this.ugSchedules.DisplayLayout.Bands[0].Columns[i].Hidden = true;
            }
        }

        public void _ShowDialog()
        {
            Cursor.Current = ColorsPV.Instance.GardazoWaitCursor;
            this.Show();
            IsDialogVisible = true;
        }

        public void UpdateTerminated()
        {
            Cursor.Current = Cursors.Default;
            this.btnOk.Visible = true;
            this.progress.AutoIncrement = false;
            this.toolStripCopy.Enabled = true;
            this.tbActionInfo.Text = QuareTix.PV.Main.Properties.Resources.RS_DatenbankErfolgreichImportiert;
            this.BringToFront();
        }

        /// <summary>
        /// The running number is inserted at the front of the caller's list, so the first row gets
        /// "1". Values fill the columns by position.
        /// </summary>
        public void AddUpdateInfos(List<string> list)
        {
            this.BringToFront();
            list.Insert(0, (m_Schedules.Rows.Count + 1).ToString());
            this.ugSchedules.BeginUpdate();
            m_Schedules.Rows.Add(list.ToArray());

            FixEvenOddRows();

            // Scrolls to the last row only when the row count is 1, 101, 201 and so on, which
            // keeps scrolling rare during long runs.
            if (this.ugSchedules.Rows.Count % 100 == 1)
            {
                ugSchedules.PerformAction(UltraGridAction.LastRowInGrid);
            }
            this.ugSchedules.EndUpdate();
            // Processes pending window messages so the grid and spinner repaint between calls.
            Application.DoEvents();
        }

        private void ugSchedules_InitializeLayout(object sender, InitializeLayoutEventArgs e)
        {
            for (int i = 0; i < ugSchedules.DisplayLayout.Bands[0].Columns.Count; i++)
            {
                ugSchedules.DisplayLayout.Bands[0].Columns[i].Layout.Override.RowSelectorAppearance.BackColor = m_SelectionColor;
                ugSchedules.DisplayLayout.Bands[0].Columns[i].Layout.Override.SelectedCellAppearance.BackColor = m_SelectionColor;
                ugSchedules.DisplayLayout.Bands[0].Columns[i].Layout.Override.SelectedRowAppearance.BackColor = m_SelectionColor;
                ugSchedules.DisplayLayout.Bands[0].Columns[i].Layout.Override.RowEditTemplateUIType = Infragistics.Win.UltraWinGrid.RowEditTemplateUIType.Default;
            }
        }

        /// <summary>
        /// Recolors every row on each call, so the cost grows with the row count. Even indexes get
        /// the stripe color and odd ones get white.
        /// </summary>
        private void FixEvenOddRows()
        {
            int index = 0;
            foreach (UltraGridRow row in ugSchedules.Rows)
            {
                if (index%2==0)
                {
                    row.Appearance.BackColor = m_StripedTableColor;
                }
                else
                {
                    row.Appearance.BackColor = System.Drawing.Color.White;
                }

                index++;
            }
        }

        private void btnOk_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Selects all rows only for the copy so it includes every row with headers, then clears
        /// the selection again.
        /// </summary>
        private void toolStripCopy_Click(object sender, EventArgs e)
        {
            ugSchedules.DisplayLayout.Override.AllowMultiCellOperations = Infragistics.Win.UltraWinGrid.AllowMultiCellOperation.CopyWithHeaders;
            this.ugSchedules.Selected.Rows.AddRange(this.ugSchedules.Rows.ToArray());
            this.ugSchedules.PerformAction(UltraGridAction.CopyWithHeaders, false, false);
            this.ugSchedules.Selected.Rows.Clear();
            MessageBox.Show(Properties.Resources.RS_Tabelle_erfolgreich_in_die_Zwischenablage_kopiert_, Properties.Resources.RS_Information);
        }

    }

}
