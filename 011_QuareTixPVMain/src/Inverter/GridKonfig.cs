/*
 * Turns a grid event's column and row index into a snapshot of that cell's grid, row, column,
 * cell, text, read-only flag and tag presence, plus typed casts of the various tags. An index of
 * -1 marks a header, so NotValid is set and only Grid is filled, and callers test NotValid before
 * touching the rest.
 */
using System.Windows.Forms;

using QuareTix.Common;

namespace QuareTix.PV.Main.Inverter
{
    public class GridKonfig
    {
        public GridKonfig(object sender, int colIndex, int rowIndex)
        {
            this.NotValid = colIndex == -1 || rowIndex == -1;
            this.Grid = sender as DataGridView;
            if (this.NotValid) return;

            this.Row = this.Grid.Rows[rowIndex];
            this.Column = this.Grid.Columns[colIndex];
            this.Cell = this.Grid.Rows[rowIndex].Cells[colIndex];

            // A null cell value becomes an empty string, so Value is never null for a valid cell.
            this.Value = this.Cell.Value == null ? string.Empty : this.Cell.Value.ToString();
            this.ReadOnly = this.Cell.ReadOnly;
            this.HasTag = this.Cell.Tag != null;
        }

        public GridKonfig(object sender, DataGridViewCellEventArgs e)
            : this(sender, e.ColumnIndex, e.RowIndex)
        {
        }

        public bool NotValid { get; private set; }
        public DataGridView Grid { get; private set; }
        public string Value { get; private set; }
        public bool ReadOnly { get; private set; }
        public DataGridViewCell Cell { get; private set; }
        public bool HasTag { get; private set; }

        public T CellTag<T>()
        {
            // Direct cast, so a tag of another type throws InvalidCastException.
            return (T)this.Cell.Tag;
        }

        public T GridTag<T>()
        {
            return (T)this.Grid.Tag;
        }

        public T ColumnTag<T>()
        {
            return (T)this.Column.Tag;
        }

        public T RowTag<T>()
        {
            return (T)this.Row.Tag;
        }

        public T RowStyleTag<T>()
        {
            return (T)this.Row.DefaultCellStyle.Tag;
        }

        public DataGridViewRow Row { get; private set; }
        public DataGridViewColumn Column { get; private set; }
    }
}
