// Replacement written for QuareTix PV: the Infragistics.Win.UltraWinEditors controls (numeric,
// text, check, date, option set, picture) on the matching WinForms controls, with the values,
// events and appearances the project's forms use. Own code, written from the project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinEditors
{
    public enum NumericType { Integer, Double, Decimal }

    public class ValidationErrorEventArgs : EventArgs
    {
        public ValidationErrorEventArgs(string invalidText, string errorMessage)
        {
            InvalidText = invalidText;
            ErrorMessage = errorMessage;
        }

        public string InvalidText { get; }
        public string ErrorMessage { get; }
        /// <summary>True keeps the focus in the editor.</summary>
        public bool RetainFocus { get; set; }
    }

    internal static class EditorBorders
    {
        internal static BorderStyle Map(UIElementBorderStyle style)
        {
            switch (style)
            {
                case UIElementBorderStyle.None: return BorderStyle.None;
                case UIElementBorderStyle.Inset:
                case UIElementBorderStyle.InsetSoft:
                case UIElementBorderStyle.Default: return BorderStyle.Fixed3D;
                default: return BorderStyle.FixedSingle;
            }
        }
    }

    /// <summary>A text box holding a number of <see cref="NumericType"/> within MinValue..MaxValue.</summary>
    public class UltraNumericEditorBase : TextBox, ISupportInitialize
    {
        public delegate void ValidationErrorEventHandler(object sender, ValidationErrorEventArgs e);

        private readonly AppearanceHolder appearance;
        private object value;
        private object minValue;
        private object maxValue;
        private NumericType numericType;
        private string maskInput;
        private UIElementBorderStyle borderStyle;

        public UltraNumericEditorBase()
        {
            appearance = new AppearanceHolder(this, ApplyAppearance);
            value = 0;
            ShowValue();
        }

        public event EventHandler ValueChanged;
        public event ValidationErrorEventHandler ValidationError;
        public event EventHandler AfterExitEditMode;

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }
        /// <summary>
        /// AlwaysInEditMode and the button, display, spin-button, prompt, mask-mode, theme and
        /// text-rendering settings below are only stored in this stub and change nothing on screen,
        /// unlike Infragistics, where they set how the editor is drawn and behaves.
        /// </summary>
        public bool AlwaysInEditMode { get; set; }
        public UIElementButtonStyle ButtonStyle { get; set; }
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }
        public Infragistics.Win.UltraWinMaskedEdit.MaskMode MaskDisplayMode { get; set; }
        public char PromptChar { get; set; } = '_';
        public ButtonAlignment SpinButtonAlignment { get; set; }
        public ButtonDisplayStyle SpinButtonDisplayStyle { get; set; }
        public TextRenderingMode TextRenderingMode { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }
        public bool Nullable { get; set; }

        private string nullText = string.Empty;
        public string NullText { get => nullText; set { nullText = value ?? string.Empty; ShowValue(); } }

        public new UIElementBorderStyle BorderStyle
        {
            get => borderStyle;
            set { borderStyle = value; base.BorderStyle = EditorBorders.Map(value); }
        }

        public NumericType NumericType
        {
            get => numericType;
            set { numericType = value; this.value = Coerce(this.value); ShowValue(); }
        }

        /// <summary>Input mask such as "nnn.nn" or "{double:4.2}"; gives the number of decimals shown.</summary>
        public string MaskInput
        {
            get => maskInput;
            set { maskInput = value; ShowValue(); }
        }

        public object MinValue { get => Coerce(minValue); set => minValue = value; }
        public object MaxValue { get => Coerce(maxValue); set => maxValue = value; }

        /// <summary>The number (boxed int or double by NumericType), or null when empty and Nullable.</summary>
        [Bindable(true)]
        public object Value
        {
            get => value;
            set
            {
                object coerced = value == null || value is DBNull ? (Nullable ? null : Coerce(0)) : Coerce(value);
                bool changed = !Equals(coerced, this.value);
                this.value = coerced;
                ShowValue();
                if (changed)
                    OnValueChanged(EventArgs.Empty);
            }
        }

        /// <summary>Text set by code is taken over as the value (a number in the current or invariant culture).</summary>
        public override string Text { get => base.Text; set => Value = value; }

        protected virtual void OnValueChanged(EventArgs e) => ValueChanged?.Invoke(this, e);

        private object Coerce(object raw)
        {
            if (raw == null || raw is DBNull)
                return null;
            if (raw is string s)
            {
                if (!double.TryParse(s, NumberStyles.Float, CultureInfo.CurrentCulture, out var d)
                    && !double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, out d))
                    return null;
                raw = d;
            }
            double number = Convert.ToDouble(raw, CultureInfo.InvariantCulture);
            switch (numericType)
            {
                case NumericType.Integer: return (int)Math.Round(number);
                case NumericType.Decimal: return (decimal)number;
                default: return number;
            }
        }

        private int Decimals()
        {
            if (numericType == NumericType.Integer)
                return 0;
            if (string.IsNullOrEmpty(maskInput))
                return -1;
            string m = maskInput.Trim('{', '}');
            int colon = m.IndexOf(':');
            if (colon >= 0)
            {
                int dot = m.IndexOf('.', colon);
                return dot >= 0 && int.TryParse(m.Substring(dot + 1), out int dec) ? dec : 0;
            }
            int p = m.LastIndexOf('.');
            return p < 0 ? 0 : m.Length - p - 1;
        }

        private void ShowValue()
        {
            string text;
            if (value == null)
                text = Focused ? string.Empty : nullText;
            else
            {
                int dec = Decimals();
                double d = Convert.ToDouble(value, CultureInfo.InvariantCulture);
                text = dec < 0 ? d.ToString(CultureInfo.CurrentCulture) : d.ToString("F" + dec, CultureInfo.CurrentCulture);
            }
            base.Text = text;
        }

        /// <summary>Takes over the typed text; false when it is no number or out of range.</summary>
        private bool CommitText()
        {
            string t = base.Text.Trim();
            if (t.Length == 0 || t == nullText)
            {
                if (Nullable)
                {
                    Value = null;
                    return true;
                }
                RaiseValidationError(t, "A value is required.");
                return false;
            }
            object parsed = Coerce(t);
            if (parsed == null)
            {
                RaiseValidationError(t, "The text is no number.");
                return false;
            }
            double d = Convert.ToDouble(parsed, CultureInfo.InvariantCulture);
            object min = MinValue, max = MaxValue;
            if ((min != null && d < Convert.ToDouble(min, CultureInfo.InvariantCulture)) || (max != null && d > Convert.ToDouble(max, CultureInfo.InvariantCulture)))
            {
                RaiseValidationError(t, "The value is out of range.");
                return false;
            }
            Value = parsed;
            return true;
        }

        private void RaiseValidationError(string text, string message)
        {
            var args = new ValidationErrorEventArgs(text, message);
            ValidationError?.Invoke(this, args);
            ShowValue();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
                CommitText();
            base.OnKeyDown(e);
        }

        protected override void OnKeyPress(KeyPressEventArgs e)
        {
            char c = e.KeyChar;
            if (!char.IsControl(c) && !char.IsDigit(c) && c != '-' && c != '+' && !(numericType != NumericType.Integer
                && (c == '.' || c == ',' || c == 'e' || c == 'E')))
                e.Handled = true;
            base.OnKeyPress(e);
        }

        protected override void OnEnter(EventArgs e)
        {
            if (value == null)
                ShowValue();
            base.OnEnter(e);
        }

        protected override void OnValidating(CancelEventArgs e)
        {
            CommitText();
            base.OnValidating(e);
        }

        /// <summary>Takes over the typed text on leaving: Leave comes before Validating.</summary>
        protected override void OnLeave(EventArgs e)
        {
            base.OnLeave(e);
            CommitText();
            AfterExitEditMode?.Invoke(this, EventArgs.Empty);
        }

        private void ApplyAppearance()
        {
            Appearance.ApplyTo(this);
            TextAlign = Appearance.HorizontalAlignment(HorizontalAlignment.Right);
        }

        public void BeginInit() { }
        public void EndInit() => ShowValue();
    }

    public class UltraNumericEditor : UltraNumericEditorBase
    {
        public UltraNumericEditor()
        {
            TextAlign = HorizontalAlignment.Right;
        }

        /// <summary>An object kept for bindings (the generator page binds the generator current to it).</summary>
        [Bindable(true)]
        public object DataContext { get; set; }
    }

    /// <summary>A text box with a value-changed event and a text shown while it is empty.</summary>
    public class UltraTextEditor : TextBox, ISupportInitialize
    {
        private readonly AppearanceHolder appearance;
        private string nullText = string.Empty;

        public UltraTextEditor()
        {
            appearance = new AppearanceHolder(this, () => { Appearance.ApplyTo(this); TextAlign = Appearance.HorizontalAlignment(HorizontalAlignment.Left); });
        }

        public event EventHandler ValueChanged;

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }

        public string NullText { get => nullText; set { nullText = value ?? string.Empty; Invalidate(); } }

        [Bindable(true)]
        public object Value { get => Text; set => Text = value == null ? string.Empty : Convert.ToString(value); }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            ValueChanged?.Invoke(this, EventArgs.Empty);
        }

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            const int WM_PAINT = 0x000F;
            if (m.Msg == WM_PAINT && Text.Length == 0 && nullText.Length > 0 && !Focused)
            {
                using (var g = CreateGraphics())
                    TextRenderer.DrawText(g, nullText, Font, ClientRectangle, SystemColors.GrayText, TextFormatFlags.Left | TextFormatFlags.Top);
            }
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class UltraCheckEditor : CheckBox, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A date picker whose <see cref="DateTime"/> property can be data-bound.</summary>
    public class UltraDateTimeEditor : DateTimePicker, ISupportInitialize
    {
        private string maskInput;

        public event EventHandler DateTimeChanged;

        [Bindable(true)]
        public DateTime DateTime { get => Value; set => Value = value; }

        /// <summary>
        /// BorderStyle and DisplayStyle are only stored in this stub and do not change how the
        /// picker is drawn, unlike Infragistics, where they set its border and look.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }
        public EmbeddableElementDisplayStyle DisplayStyle { get; set; }

        /// <summary>Input mask such as "dd.mm.yyyy", "hh:mm" or "{date}" (the culture's short date); sets the shown format.</summary>
        public string MaskInput
        {
            get => maskInput;
            set
            {
                maskInput = value;
                if (string.IsNullOrEmpty(value) || value == "{date}")
                {
                    Format = DateTimePickerFormat.Short;
                    return;
                }
                string format = value.Contains(":") && !value.Contains("/") && !value.Contains(".")
                    ? value.Replace("hh", "HH")
                    : value.Replace("mm", "MM").Replace("hh", "HH");
                if (value.Contains(" ") && value.Contains(":"))
                    format = value.Substring(0, value.IndexOf(' ')).Replace("mm", "MM") + " " + value.Substring(value.IndexOf(' ') + 1).Replace("hh", "HH");
                CustomFormat = format;
                Format = DateTimePickerFormat.Custom;
            }
        }

        protected override void OnValueChanged(EventArgs eventargs)
        {
            base.OnValueChanged(eventargs);
            DateTimeChanged?.Invoke(this, EventArgs.Empty);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }

    /// <summary>A group of option buttons built from <see cref="Items"/>; one of them is checked.</summary>
    public class UltraOptionSet : Panel, ISupportInitialize
    {
        private int checkedIndex = -1;
        private int itemSpacingVertical;
        private int textIndentation;
        private UIElementBorderStyle borderStyle;
        private bool updating;

        public UltraOptionSet()
        {
            Items.Changed += (s, e) => BuildButtons();
        }

        public event EventHandler ValueChanged;

        public ValueListItemsCollection Items { get; } = new ValueListItemsCollection();
        /// <summary>
        /// GlyphInfo is only stored in this stub; the option buttons keep the standard WinForms
        /// radio glyphs, unlike Infragistics, where it chooses the glyphs drawn.
        /// </summary>
        public GlyphInfoBase GlyphInfo { get; set; }

        public int ItemSpacingVertical { get => itemSpacingVertical; set { itemSpacingVertical = value; BuildButtons(); } }
        public int TextIndentation { get => textIndentation; set { textIndentation = value; BuildButtons(); } }

        public new UIElementBorderStyle BorderStyle
        {
            get => borderStyle;
            set { borderStyle = value; base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }

        /// <summary>Index of the checked item, -1 when none.</summary>
        public int CheckedIndex
        {
            get => checkedIndex;
            set
            {
                int index = value < -1 || value >= Items.Count ? -1 : value;
                if (index == checkedIndex && (Items.Count == 0 || value < Items.Count))
                    return;
                checkedIndex = index;
                SyncButtons();
                ValueChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>Data value of the checked item.</summary>
        public object Value => checkedIndex >= 0 ? Items[checkedIndex].DataValue : null;

        private void BuildButtons()
        {
            SuspendLayout();
            Controls.Clear();
            int y = 2;
            for (int i = 0; i < Items.Count; i++)
            {
                int index = i;
                var button = new RadioButton
                {
                    Text = Items[i].ToString(),
                    AutoSize = true,
                    Location = new Point(2, y),
                    Padding = new Padding(textIndentation, 0, 0, 0),
                    BackColor = Color.Transparent,
                };
                button.CheckedChanged += (s, e) =>
                {
                    if (!updating && ((RadioButton)s).Checked)
                        CheckedIndex = index;
                };
                Controls.Add(button);
                y += button.PreferredSize.Height + itemSpacingVertical;
            }
            ResumeLayout();
            SyncButtons();
        }

        private void SyncButtons()
        {
            updating = true;
            for (int i = 0; i < Controls.Count; i++)
                ((RadioButton)Controls[i]).Checked = i == checkedIndex;
            updating = false;
        }

        public void BeginInit() { }
        public void EndInit() => BuildButtons();
    }

    /// <summary>A picture box that shows <see cref="DefaultImage"/> while no image is set.</summary>
    public class UltraPictureBox : PictureBox
    {
        private readonly AppearanceHolder appearance;
        private Image defaultImage;
        private ScaleImage scaleImage;
        private UIElementBorderStyle borderStyle;

        public UltraPictureBox()
        {
            appearance = new AppearanceHolder(this);
            SizeMode = PictureBoxSizeMode.CenterImage;
        }

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }
        /// <summary>
        /// BorderShadowColor and ImageTransparentColor are only stored in this stub and have no
        /// effect on painting, unlike Infragistics, where they colour the border shadow and make
        /// that image colour transparent.
        /// </summary>
        public Color BorderShadowColor { get; set; }
        public Color ImageTransparentColor { get; set; }

        public new UIElementBorderStyle BorderStyle
        {
            get => borderStyle;
            set { borderStyle = value; base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default ? System.Windows.Forms.BorderStyle.None : System.Windows.Forms.BorderStyle.FixedSingle; }
        }

        public Image DefaultImage { get => defaultImage; set { defaultImage = value; Invalidate(); } }

        public ScaleImage ScaleImage
        {
            get => scaleImage;
            set { scaleImage = value; UpdateSizeMode(); }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateSizeMode();
        }

        private void UpdateSizeMode()
        {
            Image shown = Image ?? defaultImage;
            bool tooBig = shown != null && (shown.Width > ClientSize.Width || shown.Height > ClientSize.Height);
            SizeMode = scaleImage == ScaleImage.Always || (scaleImage == ScaleImage.OnlyWhenNeeded && tooBig)
                ? PictureBoxSizeMode.Zoom : PictureBoxSizeMode.CenterImage;
        }

        protected override void OnPaint(PaintEventArgs pe)
        {
            if (Image == null && defaultImage != null)
            {
                var img = defaultImage;
                Rectangle r;
                if (SizeMode == PictureBoxSizeMode.Zoom)
                {
                    float f = Math.Min((float)ClientSize.Width / img.Width, (float)ClientSize.Height / img.Height);
                    var size = new Size((int)(img.Width * f), (int)(img.Height * f));
                    r = new Rectangle((ClientSize.Width - size.Width) / 2, (ClientSize.Height - size.Height) / 2, size.Width, size.Height);
                }
                else
                    r = new Rectangle((ClientSize.Width - img.Width) / 2, (ClientSize.Height - img.Height) / 2, img.Width, img.Height);
                pe.Graphics.DrawImage(img, r);
            }
            base.OnPaint(pe);
        }
    }
}
