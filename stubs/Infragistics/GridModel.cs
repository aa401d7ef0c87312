// Replacement written for QuareTix PV: the object model of the Infragistics.Win.UltraWinGrid
// grid (layout, bands, columns, rows, cells, override settings, event arguments). The control
// that shows it is in Grid.cs. Own code, written from the project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.UltraWinGrid
{
    /// <summary>
    /// An object model for a grid: a layout holds bands, override settings, value lists and the
    /// group-by box, each band holds keyed columns, and rows built by the grid hold cells that are
    /// created the first time they are asked for. Most setters that affect drawing call the
    /// layout's Changed, which forwards to the grid's LayoutChanged. Appearances hook
    /// SubObjectPropChanged so that later edits to them also redraw. Cell values are read from and
    /// written to the row's list object through the column's PropertyDescriptor, or kept on the
    /// cell when the column is unbound.
    /// </summary>
    public enum ButtonDisplayStyle { Default, Always, OnMouseEnter, OnCellActivate, OnRowActivate }
    public enum Activation { AllowEdit, ActivateOnly, NoEdit, Disabled }
    public enum AllowAddNew { Default, No, Yes, TemplateOnBottom, TemplateOnTop, FixedAddRowOnTop, FixedAddRowOnBottom }
    public enum AllowColMoving { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowColSizing { Default, None, Free, Synchronized }
    public enum AllowColSwapping { Default, NotAllowed, WithinBand, WithinGroup }
    public enum AllowMultiCellOperation { Default, None, Copy, CopyWithHeaders, Cut, Delete, Paste, Undo, Redo, All }
    public enum AllowRowSummaries { Default, False, True, BasedOnDataType, SingleSummary }
    public enum AutoFitStyle { None, ResizeAllColumns, ExtendLastColumn }
    public enum CellClickAction { Default, Edit, EditAndSelectText, RowSelect, CellSelect }
    public enum CellDisplayStyle { Default, FormattedText, PlainText, FullEditorDisplay }
    public enum ColumnChooserStyle { Default, HiddenColumnsOnly, AllColumnsWithCheckBoxes, AllColumnsAndChildBandsWithCheckBoxes }
    public enum ColumnStyle { Default, Edit, EditButton, CheckBox, DropDown, DropDownList, DropDownValidate, Button, DropDownCalendar, Date, DateTime, Time, Integer, Double, Currency, Color, Image }
    public enum EmptyRowStyle { AlignWithDataRows, PrefixWithEmptyCell, HideRowSelector, ExtendFirstCell, ExtendRowSelector }
    public enum ExcludeFromColumnChooser { Default, True, False }
    public enum FixedRowIndicator { Default, None, Button }
    public enum HeaderClickAction { Default, Select, SortSingle, SortMulti, ExternalSortSingle, ExternalSortMulti }
    public enum MergedCellStyle { Default, Never, Always, OnlyWhenSorted }
    public enum RowEditTemplateUIType { Default, None, OnDoubleClickRow, RowSelectorImage, EditButtonColumn }
    public enum RowFilterAction { Default, HideFilteredOutRows, DisableFilteredOutRows, AppearancesOnly }
    public enum RowSizing { Default, Fixed, Free, Sychronized, AutoFixed, AutoFree }
    public enum ScrollBounds { ScrollToLastItem, ScrollToFill }
    public enum ScrollStyle { Deferred, Immediate }
    public enum Scrollbars { Default, None, Horizontal, Vertical, Both, Automatic }
    public enum SelectType { Default, None, Single, Extended, SingleAutoDrag, ExtendedAutoDrag }
    public enum UltraGridAction { FirstRowInGrid, LastRowInGrid, NextRow, PrevRow, Copy, CopyWithHeaders, CommitRow, ExitEditMode }
    public enum ViewStyleBand { Vertical, Horizontal, OutlookGroupBy }

    public class CellEventArgs : EventArgs
    {
        public CellEventArgs(UltraGridCell cell) { Cell = cell; }
        public UltraGridCell Cell { get; }
    }

    public class ClickCellEventArgs : CellEventArgs
    {
        public ClickCellEventArgs(UltraGridCell cell) : base(cell) { }
    }

    public class DoubleClickCellEventArgs : CellEventArgs
    {
        public DoubleClickCellEventArgs(UltraGridCell cell) : base(cell) { }
    }

    public class CellDataErrorEventArgs : EventArgs
    {
        public CellDataErrorEventArgs(Exception error) { Error = error; }
        public Exception Error { get; }
        public bool RaiseErrorEvent { get; set; } = true;
        public bool RestoreOriginalValue { get; set; } = true;
        public bool StayInEditMode { get; set; } = true;
    }

    public class ErrorEventArgs : CancelEventArgs
    {
        public ErrorEventArgs(string errorText, Exception exception)
        {
            ErrorText = errorText;
            Exception = exception;
        }

        public string ErrorText { get; }
        public Exception Exception { get; }
    }

    public class InitializeLayoutEventArgs : EventArgs
    {
        public InitializeLayoutEventArgs(UltraGridLayout layout) { Layout = layout; }
        public UltraGridLayout Layout { get; }
    }

    public class InitializeRowEventArgs : EventArgs
    {
        public InitializeRowEventArgs(UltraGridRow row, bool reInitialize)
        {
            Row = row;
            ReInitialize = reInitialize;
        }

        public UltraGridRow Row { get; }
        public bool ReInitialize { get; }
    }

    public class AfterSelectChangeEventArgs : EventArgs
    {
        public AfterSelectChangeEventArgs(Type type) { Type = type; }
        public Type Type { get; }
    }

    public class BeforeExitEditModeEventArgs : CancelEventArgs
    {
        public BeforeExitEditModeEventArgs(bool cancellingEditOperation) { CancellingEditOperation = cancellingEditOperation; }
        public bool CancellingEditOperation { get; }
    }

    public class BeforeColumnChooserDisplayedEventArgs : CancelEventArgs
    {
        public BeforeColumnChooserDisplayedEventArgs(ColumnChooserDialog dialog) { Dialog = dialog; }
        public ColumnChooserDialog Dialog { get; }
    }

    public delegate void AfterSelectChangeEventHandler(object sender, AfterSelectChangeEventArgs e);
    public delegate void BeforeColumnChooserDisplayedEventHandler(object sender, BeforeColumnChooserDisplayedEventArgs e);
    public delegate void BeforeExitEditModeEventHandler(object sender, BeforeExitEditModeEventArgs e);
    public delegate void CellDataErrorEventHandler(object sender, CellDataErrorEventArgs e);
    public delegate void CellEventHandler(object sender, CellEventArgs e);
    public delegate void ClickCellEventHandler(object sender, ClickCellEventArgs e);
    public delegate void DoubleClickCellEventHandler(object sender, DoubleClickCellEventArgs e);
    public delegate void ErrorEventHandler(object sender, ErrorEventArgs e);
    public delegate void InitializeLayoutEventHandler(object sender, InitializeLayoutEventArgs e);
    public delegate void InitializeRowEventHandler(object sender, InitializeRowEventArgs e);

    /// <summary>Settings that apply to all rows and cells of the grid.</summary>
    public class UltraGridOverride : SubObjectBase
    {
        private readonly Dictionary<string, AppearanceBase> appearances = new Dictionary<string, AppearanceBase>();
        private readonly UltraGridLayout layout;

        internal UltraGridOverride(UltraGridLayout layout) { this.layout = layout; }

        private AppearanceBase Get(string name)
        {
            if (!appearances.TryGetValue(name, out var a))
                Set(name, a = new Appearance());
            return a;
        }

        private void Set(string name, AppearanceBase value)
        {
            appearances[name] = value;
            value.SubObjectPropChanged += (s, e) => layout.Changed();
            layout.Changed();
        }

        internal AppearanceBase Find(string name) => appearances.TryGetValue(name, out var a) ? a : null;

        public AppearanceBase ActiveCellAppearance { get => Get(nameof(ActiveCellAppearance)); set => Set(nameof(ActiveCellAppearance), value); }
        public AppearanceBase ActiveRowAppearance { get => Get(nameof(ActiveRowAppearance)); set => Set(nameof(ActiveRowAppearance), value); }
        public AppearanceBase CardAreaAppearance { get => Get(nameof(CardAreaAppearance)); set => Set(nameof(CardAreaAppearance), value); }
        public AppearanceBase CellAppearance { get => Get(nameof(CellAppearance)); set => Set(nameof(CellAppearance), value); }
        public AppearanceBase GroupByRowAppearance { get => Get(nameof(GroupByRowAppearance)); set => Set(nameof(GroupByRowAppearance), value); }
        public AppearanceBase HeaderAppearance { get => Get(nameof(HeaderAppearance)); set => Set(nameof(HeaderAppearance), value); }
        public AppearanceBase RowAlternateAppearance { get => Get(nameof(RowAlternateAppearance)); set => Set(nameof(RowAlternateAppearance), value); }
        public AppearanceBase RowAppearance { get => Get(nameof(RowAppearance)); set => Set(nameof(RowAppearance), value); }
        public AppearanceBase RowSelectorAppearance { get => Get(nameof(RowSelectorAppearance)); set => Set(nameof(RowSelectorAppearance), value); }
        public AppearanceBase SelectedCellAppearance { get => Get(nameof(SelectedCellAppearance)); set => Set(nameof(SelectedCellAppearance), value); }
        public AppearanceBase SelectedRowAppearance { get => Get(nameof(SelectedRowAppearance)); set => Set(nameof(SelectedRowAppearance), value); }
        public AppearanceBase TemplateAddRowAppearance { get => Get(nameof(TemplateAddRowAppearance)); set => Set(nameof(TemplateAddRowAppearance), value); }

        private AllowAddNew allowAddNew;
        private AllowColSizing allowColSizing;
        private DefaultableBoolean allowDelete, allowUpdate, rowSelectors;
        private CellClickAction cellClickAction;
        private HeaderClickAction headerClickAction;
        private SelectType selectTypeRow, selectTypeCell, selectTypeCol;

        public AllowAddNew AllowAddNew { get => allowAddNew; set { allowAddNew = value; layout.Changed(); } }
        /// <summary>
        /// In this stub, this and the other auto-properties without a backing field only store the
        /// value and never call layout.Changed, so setting them does not redraw the grid; in
        /// Infragistics these settings take effect on the grid.
        /// </summary>
        public AllowColMoving AllowColMoving { get; set; }
        public AllowColSizing AllowColSizing { get => allowColSizing; set { allowColSizing = value; layout.Changed(); } }
        public AllowColSwapping AllowColSwapping { get; set; }
        public DefaultableBoolean AllowDelete { get => allowDelete; set { allowDelete = value; layout.Changed(); } }
        public AllowMultiCellOperation AllowMultiCellOperations { get; set; }
        public DefaultableBoolean AllowRowFiltering { get; set; }
        public AllowRowSummaries AllowRowSummaries { get; set; }
        public DefaultableBoolean AllowUpdate { get => allowUpdate; set { allowUpdate = value; layout.Changed(); } }
        public UIElementBorderStyle BorderStyleCell { get; set; }
        public UIElementBorderStyle BorderStyleRow { get; set; }
        public UIElementBorderStyle BorderStyleTemplateAddRow { get; set; }
        public CellClickAction CellClickAction { get => cellClickAction; set { cellClickAction = value; layout.Changed(); } }
        public int CellPadding { get; set; }
        public FixedRowIndicator FixedRowIndicator { get; set; }
        public HeaderClickAction HeaderClickAction { get => headerClickAction; set { headerClickAction = value; layout.Changed(); } }
        public HeaderStyle HeaderStyle { get; set; }
        public MergedCellStyle MergedCellStyle { get; set; }
        public RowEditTemplateUIType RowEditTemplateUIType { get; set; }
        public RowFilterAction RowFilterAction { get; set; }
        public DefaultableBoolean RowSelectors { get => rowSelectors; set { rowSelectors = value; layout.Changed(); } }
        public RowSizing RowSizing { get; set; }
        public SelectType SelectTypeCell { get => selectTypeCell; set { selectTypeCell = value; layout.Changed(); } }
        public SelectType SelectTypeCol { get => selectTypeCol; set { selectTypeCol = value; layout.Changed(); } }
        public SelectType SelectTypeRow { get => selectTypeRow; set { selectTypeRow = value; layout.Changed(); } }
    }

    public class GroupByBox : SubObjectBase
    {
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public AppearanceBase BandLabelAppearance { get; set; } = new Appearance();
        public AppearanceBase PromptAppearance { get; set; } = new Appearance();
        public UIElementBorderStyle BorderStyle { get; set; }
        /// <summary>The grid has no group-by area; it stays hidden whatever is set.</summary>
        public bool Hidden { get; set; } = true;
        public string Prompt { get; set; }
    }

    public class EmptyRowSettings
    {
        public EmptyRowStyle Style { get; set; }
        public bool ShowEmptyRows { get; set; }
    }

    /// <summary>Bands the designer defines; the first gives the column order and keys of band 0.</summary>
    public class BandsSerializer
    {
        private readonly UltraGridLayout layout;
        internal BandsSerializer(UltraGridLayout layout) { this.layout = layout; }

        public void Add(UltraGridBand band)
        {
            layout.Bands.Adopt(band);
        }
    }

    public class BandsCollection : IEnumerable<UltraGridBand>
    {
        private readonly List<UltraGridBand> bands = new List<UltraGridBand>();
        private readonly UltraGridLayout layout;

        internal BandsCollection(UltraGridLayout layout) { this.layout = layout; }

        public int Count => Math.Max(1, bands.Count);

        public UltraGridBand this[int index]
        {
            get
            {
                if (index == 0 && bands.Count == 0)
                    Adopt(new UltraGridBand("Band 0", -1));
                return bands[index];
            }
        }

        internal void Adopt(UltraGridBand band)
        {
            band.Layout = layout;
            int i = bands.FindIndex(b => b.Key == band.Key);
            if (i >= 0)
                bands[i] = band;
            else if (bands.Count == 0 || band.ParentIndex < 0)
            {
                if (bands.Count > 0)
                    bands[0] = band;
                else
                    bands.Add(band);
            }
            else
                bands.Add(band);
            layout.Changed();
        }

        public IEnumerator<UltraGridBand> GetEnumerator()
        {
            if (bands.Count == 0)
                Adopt(new UltraGridBand("Band 0", -1));
            return bands.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class UltraGridBand : SubObjectBase
    {
        private bool colHeadersVisible = true;

        public UltraGridBand(string key, int parentIndex)
        {
            Key = key;
            ParentIndex = parentIndex;
            Columns = new ColumnsCollection(this);
        }

        public string Key { get; }
        internal int ParentIndex { get; }
        public ColumnsCollection Columns { get; }
        public UltraGridLayout Layout { get; internal set; }
        public bool HeaderVisible { get; set; }
        public bool ColHeadersVisible { get => colHeadersVisible; set { colHeadersVisible = value; Layout?.Changed(); } }
        /// <summary>
        /// Always 0 in this stub, even for a band adopted with a parent index; in Infragistics it
        /// is the band's position in the Bands collection.
        /// </summary>
        public int Index => 0;
    }

    public class ColumnsCollection : IEnumerable<UltraGridColumn>
    {
        private readonly List<UltraGridColumn> columns = new List<UltraGridColumn>();
        private readonly UltraGridBand band;

        internal ColumnsCollection(UltraGridBand band) { this.band = band; }

        public int Count => columns.Count;
        public UltraGridColumn this[int index] => columns[index];

        public UltraGridColumn this[string key]
        {
            get
            {
                var c = columns.Find(x => string.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase));
                if (c == null)
                    throw new ArgumentException("Key not found: " + key, nameof(key));
                return c;
            }
        }

        internal UltraGridColumn Find(string key) => columns.Find(x => string.Equals(x.Key, key, StringComparison.OrdinalIgnoreCase));

        public bool Exists(string key) => Find(key) != null;

        /// <summary>Adds an unbound column whose values the code sets per cell.</summary>
        public UltraGridColumn Add(string key)
        {
            var existing = Find(key);
            if (existing != null)
                return existing;
            var column = new UltraGridColumn(key);
            Insert(column);
            band.Layout?.Changed();
            return column;
        }

        public void AddRange(object[] newColumns)
        {
            foreach (UltraGridColumn c in newColumns)
                Insert(c);
            band.Layout?.Changed();
        }

        internal void Insert(UltraGridColumn column)
        {
            column.Band = band;
            if (column.Header.VisiblePosition < 0)
                column.Header.VisiblePosition = columns.Count;
            columns.Add(column);
        }

        public int IndexOf(UltraGridColumn column) => columns.IndexOf(column);

        public IEnumerator<UltraGridColumn> GetEnumerator() => columns.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => columns.GetEnumerator();
    }

    public class ColumnHeader : SubObjectBase
    {
        private readonly UltraGridColumn column;
        private string caption;
        private int visiblePosition = -1;

        internal ColumnHeader(UltraGridColumn column) { this.column = column; }

        public string Caption { get => caption ?? column.Key; set { caption = value; column.Changed(); } }
        public int VisiblePosition { get => visiblePosition; set { visiblePosition = value; column.Changed(); } }
        public AppearanceBase Appearance { get; set; } = new Appearance();
    }

    public class UltraGridColumn : SubObjectBase
    {
        private bool hidden;
        private int width;
        private string format;
        private Activation cellActivation;
        private IValueList valueList;
        private ColumnStyle style;
        private AppearanceBase cellAppearance;

        public UltraGridColumn(string key)
        {
            Key = key;
            Header = new ColumnHeader(this);
            Editor = new EmbeddableEditorBase(() => Band?.Layout?.Grid?.EditorValue(this));
        }

        public string Key { get; }
        public UltraGridBand Band { get; internal set; }
        public UltraGridLayout Layout => Band?.Layout;
        public ColumnHeader Header { get; }
        public int Index => Band == null ? -1 : Band.Columns.IndexOf(this);
        public EmbeddableEditorBase Editor { get; }
        /// <summary>The bound property, null for an unbound column.</summary>
        internal PropertyDescriptor Property { get; set; }
        public bool IsBound => Property != null;
        public Type DataType => Property?.PropertyType ?? typeof(object);

        public bool Hidden { get => hidden; set { hidden = value; Changed(); } }
        public int Width { get => width; set { width = value; Changed(); } }
        public string Format { get => format; set { format = value; Changed(); } }
        public Activation CellActivation { get => cellActivation; set { cellActivation = value; Changed(); } }
        public ColumnStyle Style { get => style; set { style = value; Changed(); } }
        public IValueList ValueList { get => valueList; set { valueList = value; Changed(); } }
        public ButtonDisplayStyle ButtonDisplayStyle { get; set; }
        public CellDisplayStyle CellDisplayStyle { get; set; }
        public ExcludeFromColumnChooser ExcludeFromColumnChooser { get; set; }
        public bool TabStop { get; set; } = true;
        public IFormatProvider FormatInfo { get; set; }
        /// <summary>Compares two <see cref="UltraGridCell"/>s when the rows are sorted by this column.</summary>
        public IComparer SortComparer { get; set; }

        public AppearanceBase CellAppearance
        {
            get
            {
                if (cellAppearance == null)
                    CellAppearance = new Appearance();
                return cellAppearance;
            }
            set
            {
                cellAppearance = value;
                value.SubObjectPropChanged += (s, e) => Changed();
                Changed();
            }
        }

        internal bool HasCellAppearance => cellAppearance != null;

        internal void Changed() => Band?.Layout?.Changed();

        /// <summary>The text shown for a value: value-list text, or the value formatted with <see cref="Format"/>.</summary>
        internal string FormatValue(object value)
        {
            if (value == null || value is DBNull)
                return string.Empty;
            if (valueList is ValueList list)
                return list.DisplayTextOf(value);
            if (!string.IsNullOrEmpty(format) && value is IFormattable f)
                return f.ToString(format, FormatInfo ?? CultureInfo.CurrentCulture);
            return Convert.ToString(value, FormatInfo ?? CultureInfo.CurrentCulture);
        }
    }

    public class CellsCollection : IEnumerable<UltraGridCell>
    {
        private readonly UltraGridRow row;
        private readonly Dictionary<UltraGridColumn, UltraGridCell> cells = new Dictionary<UltraGridColumn, UltraGridCell>();

        internal CellsCollection(UltraGridRow row) { this.row = row; }

        public UltraGridCell this[int index] => this[row.Band.Columns[index]];
        public UltraGridCell this[string key] => this[row.Band.Columns[key]];

        public UltraGridCell this[UltraGridColumn column]
        {
            get
            {
                if (!cells.TryGetValue(column, out var cell))
                    cells[column] = cell = new UltraGridCell(row, column);
                return cell;
            }
        }

        public int Count => row.Band.Columns.Count;

        internal bool TryGet(UltraGridColumn column, out UltraGridCell cell) => cells.TryGetValue(column, out cell);

        public IEnumerator<UltraGridCell> GetEnumerator()
        {
            foreach (var c in row.Band.Columns)
                yield return this[c];
        }

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class UltraGridCell : SubObjectBase
    {
        private object unboundValue;
        private AppearanceBase appearance;
        private string toolTipText;

        internal UltraGridCell(UltraGridRow row, UltraGridColumn column)
        {
            Row = row;
            Column = column;
        }

        public UltraGridRow Row { get; }
        public UltraGridColumn Column { get; }
        internal object EditStartValue { get; set; }
        internal bool HasAppearance => appearance != null;

        public AppearanceBase Appearance
        {
            get
            {
                if (appearance == null)
                {
                    appearance = new Appearance();
                    appearance.SubObjectPropChanged += (s, e) => Refresh();
                }
                return appearance;
            }
            set => appearance = value;
        }

        public string ToolTipText { get => toolTipText; set { toolTipText = value; Refresh(); } }

        /// <summary>The value: the bound property of the row's object, or the value set on an unbound cell.</summary>
        public object Value
        {
            get
            {
                if (Column.Property != null && Row.ListObject != null)
                    return Column.Property.GetValue(Row.ListObject);
                return unboundValue;
            }
            set
            {
                if (Column.Property != null && Row.ListObject != null)
                {
                    if (Column.Property.IsReadOnly)
                        throw new InvalidOperationException("The column '" + Column.Key + "' is read-only.");
                    Column.Property.SetValue(Row.ListObject, ConvertTo(value, Column.Property.PropertyType));
                }
                else
                    unboundValue = value;
                if (Column.ValueList is ValueList list)
                    list.SelectedItemIndex = list.ValueListItems.IndexOfValue(value);
                Refresh();
            }
        }

        /// <summary>The value the cell had when its editing began (the current value when it is not being edited).</summary>
        public object OriginalValue => EditStartValue ?? Value;

        /// <summary>The shown text (while the cell is edited, the text in the editor).</summary>
        public string Text
        {
            get
            {
                var grid = Row.Grid;
                if (grid != null && grid.IsEditing(this, out string editText))
                    return editText;
                return Column.FormatValue(Value);
            }
        }

        public int Height => Row.Height;
        public bool Activated => Row.Grid?.ActiveCell == this;

        public void Refresh() => Row.Grid?.RefreshCell(this);

        public void Activate() => Row.Grid?.ActivateCell(this);

        internal static object ConvertTo(object value, Type type)
        {
            var target = Nullable.GetUnderlyingType(type) ?? type;
            bool canBeNull = !type.IsValueType || Nullable.GetUnderlyingType(type) != null;
            if (value == null || value is DBNull)
                return canBeNull ? null : Activator.CreateInstance(type);
            if (value is string empty && empty.Length == 0 && target != typeof(string))
            {
                if (canBeNull)
                    return null;
                throw new FormatException("An empty text is no value of type " + target.Name + ".");
            }
            if (target.IsInstanceOfType(value))
                return value;
            if (target.IsEnum)
                return value is string es ? Enum.Parse(target, es) : Enum.ToObject(target, value);
            if (value is string s)
            {
                var converter = TypeDescriptor.GetConverter(target);
                return converter.ConvertFromString(null, CultureInfo.CurrentCulture, s);
            }
            return Convert.ChangeType(value, target, CultureInfo.CurrentCulture);
        }
    }

    public class UltraGridRow : SubObjectBase
    {
        private AppearanceBase appearance;

        internal UltraGridRow(UltraGrid grid, UltraGridBand band, object listObject)
        {
            Grid = grid;
            Band = band;
            ListObject = listObject;
            Cells = new CellsCollection(this);
        }

        internal UltraGrid Grid { get; }
        public UltraGridBand Band { get; }
        public object ListObject { get; internal set; }
        public CellsCollection Cells { get; }
        /// <summary>
        /// Always true in this stub, which builds only rows that belong to list objects; in
        /// Infragistics it is false for group-by rows and other rows that do not stand for a list
        /// object.
        /// </summary>
        public bool IsDataRow => true;
        public int Index => Grid == null ? -1 : Grid.Rows.IndexOf(this);
        public int ListIndex { get; internal set; }
        public int Height => Grid == null ? 20 : Grid.RowHeight(this);
        internal bool HasAppearance => appearance != null;

        public AppearanceBase Appearance
        {
            get
            {
                if (appearance == null)
                {
                    appearance = new Appearance();
                    appearance.SubObjectPropChanged += (s, e) => Grid?.RefreshRow(this);
                }
                return appearance;
            }
            set => appearance = value;
        }

        public bool Selected
        {
            get => Grid != null && Grid.IsRowSelected(this);
            set => Grid?.SelectRow(this, value);
        }

        public bool Activated
        {
            get => Grid != null && Grid.ActiveRow == this;
            set { if (value) Activate(); }
        }

        public bool Activate()
        {
            if (Grid == null)
                return false;
            Grid.ActiveRow = this;
            return true;
        }

        public void Refresh() => Grid?.RefreshRow(this);
    }

    public class RowsCollection : IEnumerable<UltraGridRow>
    {
        private readonly List<UltraGridRow> rows = new List<UltraGridRow>();

        public int Count => rows.Count;
        public UltraGridRow this[int index] => rows[index];
        public int IndexOf(UltraGridRow row) => rows.IndexOf(row);

        internal List<UltraGridRow> Items => rows;

        public IEnumerator<UltraGridRow> GetEnumerator() => rows.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => rows.GetEnumerator();
    }

    public class SelectedRowsCollection : IEnumerable<UltraGridRow>
    {
        private readonly UltraGrid grid;
        internal SelectedRowsCollection(UltraGrid grid) { this.grid = grid; }

        public int Count => grid.SelectedRowList().Count;
        public UltraGridRow this[int index] => grid.SelectedRowList()[index];

        public void AddRange(UltraGridRow[] rows)
        {
            foreach (var r in rows)
                grid.SelectRow(r, true);
        }

        public void Clear() => grid.ClearSelection();

        public IEnumerator<UltraGridRow> GetEnumerator() => grid.SelectedRowList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class Selected
    {
        internal Selected(UltraGrid grid) { Rows = new SelectedRowsCollection(grid); }
        public SelectedRowsCollection Rows { get; }
    }

    /// <summary>The whole-grid settings, reached through DisplayLayout or InitializeLayoutEventArgs.Layout.</summary>
    public class UltraGridLayout : SubObjectBase
    {
        private AppearanceBase appearance;
        private AutoFitStyle autoFitStyle;
        private Scrollbars scrollbars;
        private UIElementBorderStyle borderStyle;

        internal UltraGridLayout(UltraGrid grid)
        {
            Grid = grid;
            Bands = new BandsCollection(this);
            BandsSerializer = new BandsSerializer(this);
            Override = new UltraGridOverride(this);
        }

        internal UltraGrid Grid { get; }
        internal void Changed() => Grid?.LayoutChanged();

        public BandsCollection Bands { get; }
        public BandsSerializer BandsSerializer { get; }
        public UltraGridOverride Override { get; }
        public GroupByBox GroupByBox { get; } = new GroupByBox();
        public EmptyRowSettings EmptyRowSettings { get; } = new EmptyRowSettings();
        public ValueListsCollection ValueLists { get; } = new ValueListsCollection();
        public UIElement UIElement => Grid?.CreateUIElement();

        public AppearanceBase Appearance
        {
            get
            {
                if (appearance == null)
                    Appearance = new Appearance();
                return appearance;
            }
            set
            {
                appearance = value;
                value.SubObjectPropChanged += (s, e) => Changed();
                Changed();
            }
        }

        internal bool HasAppearance => appearance != null;

        public AutoFitStyle AutoFitStyle { get => autoFitStyle; set { autoFitStyle = value; Changed(); } }
        public UIElementBorderStyle BorderStyle { get => borderStyle; set { borderStyle = value; Changed(); } }
        public Scrollbars Scrollbars { get => scrollbars; set { scrollbars = value; Changed(); } }
        public DefaultableBoolean CaptionVisible { get; set; }
        public DefaultableBoolean ColumnChooserEnabled { get; set; }
        public int MaxColScrollRegions { get; set; }
        public int MaxRowScrollRegions { get; set; }
        public ScrollBounds ScrollBounds { get; set; }
        public ScrollStyle ScrollStyle { get; set; }
        public ViewStyleBand ViewStyleBand { get; set; }
    }

    /// <summary>The list of columns in the column chooser; ticking one shows it.</summary>
    public class UltraGridColumnChooser : CheckedListBox
    {
        private UltraGridLayout layout;
        private bool filling;

        public UltraGridColumnChooser()
        {
            CheckOnClick = true;
            Dock = DockStyle.Fill;
        }

        public ColumnChooserStyle Style { get; set; }

        public UltraGridLayout DisplayLayout
        {
            get => layout;
            set { layout = value; Fill(); }
        }

        internal void Fill()
        {
            filling = true;
            Items.Clear();
            if (layout != null)
            {
                foreach (var c in layout.Bands[0].Columns)
                {
                    if (c.ExcludeFromColumnChooser == ExcludeFromColumnChooser.True)
                        continue;
                    if (Style == ColumnChooserStyle.HiddenColumnsOnly && !c.Hidden)
                        continue;
                    Items.Add(new ChooserItem(c), !c.Hidden);
                }
            }
            filling = false;
        }

        protected override void OnItemCheck(ItemCheckEventArgs ice)
        {
            base.OnItemCheck(ice);
            if (!filling && Items[ice.Index] is ChooserItem item)
                item.Column.Hidden = ice.NewValue != CheckState.Checked;
        }

        private sealed class ChooserItem
        {
            internal ChooserItem(UltraGridColumn column) { Column = column; }
            internal UltraGridColumn Column { get; }
            public override string ToString() => Column.Header.Caption;
        }
    }

    public class ColumnChooserDialog : Form
    {
        public ColumnChooserDialog()
        {
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            StartPosition = FormStartPosition.CenterParent;
            ShowInTaskbar = false;
            Size = new Size(220, 320);
            ColumnChooserControl = new UltraGridColumnChooser();
            Controls.Add(ColumnChooserControl);
        }

        public UltraGridColumnChooser ColumnChooserControl { get; }
    }
}
