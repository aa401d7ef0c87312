// Replacement written for QuareTix PV: shared Infragistics.Win types (value lists for drop-down
// cells and option sets, editor objects, hit-test elements, data filters, the control base).
// Own code, written from the project's callers.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
    /// <summary>A list of values a cell or editor offers.</summary>
    public interface IValueList
    {
        /// <summary>Index of the item picked last, -1 when none.</summary>
        int SelectedItemIndex { get; set; }
        /// <summary>Data value of the item at <paramref name="index"/>.</summary>
        object GetValue(int index);
    }

    public class ValueListItem : SubObjectBase
    {
        public ValueListItem() { }

        public ValueListItem(object dataValue, string displayText)
        {
            DataValue = dataValue;
            DisplayText = displayText;
        }

        public object DataValue { get; set; }
        public string DisplayText { get; set; }

        public override string ToString() => DisplayText ?? Convert.ToString(DataValue);
    }

    public class ValueListItemsCollection : IEnumerable<ValueListItem>
    {
        private readonly List<ValueListItem> items = new List<ValueListItem>();

        internal event EventHandler Changed;

        public int Count => items.Count;
        public ValueListItem this[int index] => items[index];

        public ValueListItem Add(object dataValue, string displayText)
        {
            var item = new ValueListItem(dataValue, displayText);
            items.Add(item);
            Changed?.Invoke(this, EventArgs.Empty);
            return item;
        }

        public void AddRange(ValueListItem[] newItems)
        {
            items.AddRange(newItems);
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public void Clear()
        {
            items.Clear();
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public IEnumerator<ValueListItem> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();

        internal int IndexOfValue(object value)
        {
            for (int i = 0; i < items.Count; i++)
            {
                if (Equals(items[i].DataValue, value) || (value is string s && (s == items[i].DisplayText || s == Convert.ToString(items[i].DataValue))))
                    return i;
            }
            return -1;
        }
    }

    public class ValueList : SubObjectBase, IValueList
    {
        public ValueList() : this(string.Empty) { }

        public ValueList(string key) { Key = key; }

        public string Key { get; }
        public ValueListDisplayStyle DisplayStyle { get; set; }
        public ValueListItemsCollection ValueListItems { get; } = new ValueListItemsCollection();
        public int SelectedItemIndex { get; set; } = -1;

        public object GetValue(int index)
        {
            return index >= 0 && index < ValueListItems.Count ? ValueListItems[index].DataValue : null;
        }

        /// <summary>Text shown for a data value.</summary>
        internal string DisplayTextOf(object value)
        {
            int index = ValueListItems.IndexOfValue(value);
            if (index < 0)
                return Convert.ToString(value);
            return DisplayStyle == ValueListDisplayStyle.DataValue ? Convert.ToString(ValueListItems[index].DataValue) : ValueListItems[index].ToString();
        }
    }

    public class ValueListsCollection : IEnumerable<ValueList>
    {
        private readonly List<ValueList> lists = new List<ValueList>();

        public ValueList this[string key] => lists.Find(l => l.Key == key);
        public ValueList this[int index] => lists[index];
        public int Count => lists.Count;

        public ValueList Add(string key)
        {
            if (Exists(key))
                throw new ArgumentException("A value list with the key '" + key + "' exists already.");
            var list = new ValueList(key);
            lists.Add(list);
            return list;
        }

        public bool Exists(string key) => lists.Exists(l => l.Key == key);

        public IEnumerator<ValueList> GetEnumerator() => lists.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => lists.GetEnumerator();
    }

    /// <summary>The editor of a column: gives the value being edited.</summary>
    public class EmbeddableEditorBase
    {
        private readonly Func<object> valueSource;

        internal EmbeddableEditorBase(Func<object> valueSource)
        {
            this.valueSource = valueSource;
        }

        /// <summary>The value in the editor (the active cell's value while it is edited).</summary>
        public object Value => valueSource?.Invoke();
    }

    /// <summary>Date editor of a date column, with its drop-down button setting.</summary>
    public class DateTimeEditor : EmbeddableEditorBase
    {
        internal DateTimeEditor(Func<object> valueSource) : base(valueSource) { }

        internal event EventHandler DisplayChanged;

        private ButtonDisplayStyle dropDownButtonDisplayStyle = ButtonDisplayStyle.Always;

        public ButtonDisplayStyle DropDownButtonDisplayStyle
        {
            get => dropDownButtonDisplayStyle;
            set { dropDownButtonDisplayStyle = value; DisplayChanged?.Invoke(this, EventArgs.Empty); }
        }
    }

    /// <summary>Glyph sets for check and option glyphs.</summary>
    public class GlyphInfoBase
    {
        internal GlyphInfoBase(string name) { Name = name; }
        public string Name { get; }
    }

    public static class UIElementDrawParams
    {
        public static GlyphInfoBase Office2007RadioButtonGlyphInfo { get; } = new GlyphInfoBase("Office2007RadioButton");
    }

    /// <summary>A hit-test element: the part of a control under a point, with the objects it shows.</summary>
    public class UIElement
    {
        private readonly object[] contexts;
        private readonly Func<Point, UIElement> hitTest;

        internal UIElement(Func<Point, UIElement> hitTest, params object[] contexts)
        {
            this.hitTest = hitTest;
            this.contexts = contexts ?? new object[0];
        }

        /// <summary>The element under <paramref name="point"/> (client co-ordinates of the control), or null.</summary>
        public UIElement ElementFromPoint(Point point) => hitTest?.Invoke(point);

        /// <summary>The shown object of <paramref name="type"/> (e.g. the row of a cell), else null.</summary>
        public object GetContext(Type type)
        {
            foreach (var context in contexts)
            {
                if (context != null && type.IsInstanceOfType(context))
                    return context;
            }
            return null;
        }
    }

    public class EditorDataFilterConvertArgs
    {
        public EditorDataFilterConvertArgs(object value, ConversionDirection direction)
        {
            Value = value;
            Direction = direction;
        }

        public ConversionDirection Direction { get; }
        public bool Handled { get; set; }
        public object Value { get; }
    }

    /// <summary>Converts values between an editor and the object that owns the value.</summary>
    public interface IEditorDataFilter
    {
        object Convert(EditorDataFilterConvertArgs conversionArgs);
    }

    /// <summary>Base of the owner-drawn controls: appearance, styling flags and designer init.</summary>
    public abstract class UltraControlBase : Control, ISupportInitialize
    {
        private readonly AppearanceHolder appearance;
        private int initCount;

        protected UltraControlBase()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor, true);
            appearance = new AppearanceHolder(this);
        }

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }
        public bool UseAppStyling { get; set; } = true;
        public DefaultableBoolean UseOsThemes { get; set; }
        public TextRenderingMode TextRenderingMode { get; set; }

        protected bool IsInitializing => initCount > 0;

        public void BeginInit() { initCount++; }

        public void EndInit()
        {
            if (initCount > 0 && --initCount == 0)
                OnEndInit();
        }

        protected virtual void OnEndInit()
        {
            PerformLayout();
            Invalidate();
        }
    }
}
