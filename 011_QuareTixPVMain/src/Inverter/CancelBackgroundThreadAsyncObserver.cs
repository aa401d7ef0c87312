/*
 * Shows a one-row status grid for a module-area wiring. An icon in the first cell reflects whether
 * the area list matches the module count of a PV system, and the second cell carries the wiring
 * label. InitTable must run first: it stores the area list and system, builds the three columns
 * and the single row. UpdateValuesForDisplay later recomputes only the icon from that stored
 * state.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;


namespace QuareTix.PV.Main.Inverter
{
    internal class CancelBackgroundThreadAsyncObserver : EasyGridDecorator
    {
        /// <summary>
        /// Set only by InitTable, not by the constructor, and read again by UpdateValuesForDisplay.
        /// </summary>
        private ModuleAreaList arealist;
        private PvSystem firstCsd;

        public CancelBackgroundThreadAsyncObserver(VerschaltungsListe vsList, ModuleAreaList arealist)
            : base(vsList, arealist)
        {
            
        }

       
        /// <summary>
        /// Writes into Rows[0], which exists only after InitTable has run. With no stored system
        /// the icon cell is cleared to null.
        /// </summary>
        public void UpdateValuesForDisplay()
        {
            Image image = null;
            if (firstCsd != null)
            {
                image = GetModulFeldIcon(arealist.IsEqual(firstCsd.Modulanzahl));
            }

            Rows[0].Cells[0].Value = image;
        }

        public void InitTable(ModuleAreaList aArealist, PvSystem csd)
        {
            arealist = aArealist;
            firstCsd = csd;
            ColumnHeadersVisible = true;
            ColumnHeadersHeight = 22;
            ColumnHeadersDefaultCellStyle.BackColor = ColorsPV.Instance.BackGround;
            ColumnHeadersDefaultCellStyle.ForeColor = SystemColors.ControlDarkDark;

            var dataGridViewColumn1 = GetDataColumn(true, BDEW_WIDTH, true);
            dataGridViewColumn1.HeaderText = Resources.RS_Pruefung.ToUpper();
            Columns.Add(dataGridViewColumn1);


            dataGridViewColumn1 = GetDataColumn(true, W25, false);
            dataGridViewColumn1.HeaderText = Resources.RS_Werte.ToUpper();
            Columns.Add(dataGridViewColumn1);


            dataGridViewColumn1 = GetDataColumn(true, WIDTH, true);
            dataGridViewColumn1.HeaderText = Resources.RS_Aendern.ToUpper();
            Columns.Add(dataGridViewColumn1);


            Rows.Clear();
            RowCount = 1;
            var row = Rows[0];
            row.Height = 22;
            row.DefaultCellStyle.BackColor = Color.FromArgb(243, 248, 252);
            row.DefaultCellStyle.ForeColor = Color.FromArgb(41, 105, 163);
            row.DefaultCellStyle.Font = GuiConfig.Instance.BoldFont;
            // Selection colours are set equal to the normal colours, so a selected cell looks
            // unchanged.
            row.DefaultCellStyle.SelectionForeColor = row.DefaultCellStyle.ForeColor;
            row.DefaultCellStyle.SelectionBackColor = row.DefaultCellStyle.BackColor;

            Image image = null;
            if (csd != null)
            {
                // The icon is chosen from whether the area list matches the system's Modulanzahl;
                // without a system the cell stays empty.
                image = GetModulFeldIcon(aArealist.IsEqual(csd.Modulanzahl));               
            }
            // Indexes aArealist[0], so the area list must hold at least one area.
            SetCellValue(row.Cells[0], image, aArealist[0].ModulfeldId, TextAlignment.MiddleCenter);
            row.Cells[0].ToolTipText = Resources.RS_Anlage_prüfen;

            SetCellValue(row.Cells[1], Resources.RS_Verschaltung.ToUpper() + ": " + aArealist.Bezeichnung, 0);
            // The 22-pixel header plus the single 22-pixel row give 44.
            Height = 44;
        }

        
    }
}
