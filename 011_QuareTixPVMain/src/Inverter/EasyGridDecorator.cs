using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Grid base for the one-row tables below an inverter (check row, operating mode row): a
    /// check icon column of BDEW_WIDTH, a value column of W25 and a change column of WIDTH.
    /// </summary>
    class EasyGridDecorator : MpptGrid
    {
        /// <summary>Width of the change (button) column.</summary>
        public const int WIDTH = 60;
        /// <summary>Width of the value column.</summary>
        public const int W25 = 450;
        /// <summary>Width of the check icon column.</summary>
        public const int BDEW_WIDTH = 25;

        protected enum TextAlignment
        {
            MiddleLeft = 0,
            MiddleCenter = 1,
            MiddleRight = 2
        }

        public EasyGridDecorator(VerschaltungsListe vsList, ModuleAreaList arealist)
            : base(vsList, arealist)
        {
            CellPainting -= _CellPainting;
            CellPainting += gridControl_CellPainting;
            // The check dialog opens only from a cell that names what it checks.
            CellMouseClick -= _CellMouseClick;
            CellMouseClick += gridControl_CellMouseClick;
        }

        protected void gridControl_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            _CellPainting(sender, e);
        }

        private void gridControl_CellMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            if (e.ColumnIndex != 0 || e.RowIndex < 0 || !(Rows[e.RowIndex].Cells[0].Tag is Guid))
            {
                return;
            }
            _CellMouseClick(sender, e);
        }

        /// <summary>Green tick when the areas match the wired module count, else red cross.</summary>
        protected Image GetModulFeldIcon(bool isEqual)
        {
            return SetImageCell(isEqual);
        }

        /// <summary>A width below the grid's minimum column width gets that minimum.</summary>
        protected DataGridViewColumn GetDataColumn(bool readOnly, int width, bool imageColumn)
        {
            return CreateColumnsDefault(readOnly, Math.Max(width, 5), imageColumn);
        }

        protected DataGridViewColumn GetComboBoxColumn(int width, int dropDownWidth, List<string> list)
        {
            return CreateColumns(width, dropDownWidth, list);
        }

        protected DataGridViewColumn GetLinkColumn(bool readOnly, int width)
        {
            var column = CreateColumnMeldungenChange(readOnly, width);
            column.CellTemplate = new DataGridViewLinkCell();
            return column;
        }

        protected void SetCellValue(DataGridViewCell cell, object value, object tag, TextAlignment alignment)
        {
            SetCell(cell, value, tag, (int)alignment);
        }

        /// <param name="alignment">0 = left, 1 = centre, otherwise right</param>
        protected void SetCellValue(DataGridViewCell cell, object value, object tag, int alignment)
        {
            SetCell(cell, value, tag, alignment);
        }

        protected void SetCellValue(DataGridViewCell cell, object value, int alignment)
        {
            SetCell(cell, value, alignment);
        }

        protected void SetCellValue(DataGridViewCell cell, object value, object tag)
        {
            SetCellTextModulList(cell, value, tag);
        }

        protected void SetCellValue(DataGridViewCell cell, object value)
        {
            SetCellTextUniversalModulList(cell, value);
        }
    }
}
