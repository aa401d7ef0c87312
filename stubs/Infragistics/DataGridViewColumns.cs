// Replacement written for QuareTix PV: the Infragistics.Win.UltraDataGridView editor columns that
// the forms put into standard DataGridViews (numeric and date columns with masks). Own code,
// written from the project's callers.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraDataGridView
{
    /// <summary>A text column with an editor object, a mask and a value for new rows.</summary>
    public class UltraEditorButtonColumnBase : DataGridViewTextBoxColumn
    {
        public UltraEditorButtonColumnBase() { }
        public UltraEditorButtonColumnBase(IContainer container) { container?.Add(new ColumnComponent(this)); }

        public object DefaultNewRowValue { get; set; }
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public SpinButtonDisplayStyle SpinButtonAlignment { get; set; }
        public virtual EmbeddableEditorBase Editor => null;

        private string maskInput;

        /// <summary>Input mask such as "nnn.nn" or "dd.mm.yyyy"; sets the shown format.</summary>
        public string MaskInput
        {
            get => maskInput;
            set
            {
                maskInput = value;
                DefaultCellStyle.Format = FormatFromMask(value);
            }
        }

        protected virtual string FormatFromMask(string mask) => DefaultCellStyle.Format;

        public override object Clone()
        {
            var clone = (UltraEditorButtonColumnBase)base.Clone();
            clone.DefaultNewRowValue = DefaultNewRowValue;
            clone.DisplayStyle = DisplayStyle;
            clone.SpinButtonAlignment = SpinButtonAlignment;
            clone.maskInput = maskInput;
            return clone;
        }

        /// <summary>Lets a designer container own the column (columns are no components).</summary>
        private sealed class ColumnComponent : Component
        {
            private readonly DataGridViewColumn column;
            internal ColumnComponent(DataGridViewColumn column) { this.column = column; }
            protected override void Dispose(bool disposing)
            {
                if (disposing)
                    column.Dispose();
                base.Dispose(disposing);
            }
        }
    }

    public class UltraNumericEditorColumn : UltraEditorButtonColumnBase
    {
        public UltraNumericEditorColumn() { ValueType = typeof(double); }
        public UltraNumericEditorColumn(IContainer container) : base(container) { ValueType = typeof(double); }

        public char PadChar { get; set; }
        public char PromptChar { get; set; } = '_';

        protected override string FormatFromMask(string mask)
        {
            if (string.IsNullOrEmpty(mask))
                return string.Empty;
            int dot = mask.LastIndexOf('.');
            if (dot < 0)
            {
                ValueType = typeof(int);
                return "0";
            }
            return "F" + (mask.Length - dot - 1).ToString(CultureInfo.InvariantCulture);
        }
    }

    public class UltraDateTimeEditorColumn : UltraEditorButtonColumnBase
    {
        private readonly DateTimeEditor editor;

        public UltraDateTimeEditorColumn() : this(null) { }

        public UltraDateTimeEditorColumn(IContainer container) : base(container)
        {
            ValueType = typeof(DateTime);
            editor = new DateTimeEditor(() => DataGridView?.CurrentCell?.OwningColumn == this ? DataGridView.CurrentCell.Value : null);
            editor.DisplayChanged += (s, e) => DataGridView?.InvalidateColumn(Index);
        }

        public DropDownListAlignment DropDownCalendarAlignment { get; set; }

        /// <summary>The date editor; its drop-down button setting decides whether the column may be edited.</summary>
        public override EmbeddableEditorBase Editor => editor;

        protected override string FormatFromMask(string mask)
        {
            if (string.IsNullOrEmpty(mask) || mask == "{date}")
                return "d";
            return mask.Replace("mm", "MM").Replace("hh", "HH").Replace("nn", "mm");
        }
    }
}
