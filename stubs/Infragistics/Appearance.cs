// Replacement written for QuareTix PV: appearance objects (colours, image, font, alignment) that
// the project's forms set on controls, cells and nodes, and that the controls below apply when
// they paint. Own code, written from the project's callers.
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
    /// <summary>Font settings of an appearance; unset values keep the control's font.</summary>
    public class FontData
    {
        private string name;
        private float sizeInPoints;

        internal event EventHandler Changed;

        public string Name { get => name; set { name = value; Changed?.Invoke(this, EventArgs.Empty); } }
        public float SizeInPoints { get => sizeInPoints; set { sizeInPoints = value; Changed?.Invoke(this, EventArgs.Empty); } }

        internal bool IsSet => !string.IsNullOrEmpty(name) || sizeInPoints > 0;

        internal Font Apply(Font baseFont)
        {
            if (!IsSet || baseFont == null)
                return baseFont;
            return new Font(string.IsNullOrEmpty(name) ? baseFont.FontFamily.Name : name,
                sizeInPoints > 0 ? sizeInPoints : baseFont.SizeInPoints, baseFont.Style, GraphicsUnit.Point);
        }
    }

    /// <summary>Colours, image and alignment of an element. Empty colours mean "not set".</summary>
    public abstract class AppearanceBase : SubObjectBase
    {
        private Color backColor = Color.Empty, backColor2 = Color.Empty, borderColor = Color.Empty, foreColor = Color.Empty;
        private object image;
        private Image imageBackgroundDisabled;
        private HAlign textHAlign;

        public Color BackColor { get => backColor; set { backColor = value; NotifyPropChange(); } }
        public Color BackColor2 { get => backColor2; set { backColor2 = value; NotifyPropChange(); } }
        public Color BorderColor { get => borderColor; set { borderColor = value; NotifyPropChange(); } }
        public Color ForeColor { get => foreColor; set { foreColor = value; NotifyPropChange(); } }
        /// <summary>An Image, or an index/key into the owner's image list.</summary>
        public object Image { get => image; set { image = value; NotifyPropChange(); } }
        public Image ImageBackgroundDisabled { get => imageBackgroundDisabled; set { imageBackgroundDisabled = value; NotifyPropChange(); } }
        public HAlign TextHAlign { get => textHAlign; set { textHAlign = value; NotifyPropChange(); } }

        /// <summary>The image as a bitmap: an Image, or an entry of <paramref name="list"/> by index or key.</summary>
        internal Image ResolveImage(ImageList list)
        {
            if (image is Image img)
                return img;
            if (list != null && image is int index && index >= 0 && index < list.Images.Count)
                return list.Images[index];
            if (list != null && image is string key && list.Images.ContainsKey(key))
                return list.Images[key];
            return null;
        }

        internal ContentAlignment TextAlignment(ContentAlignment fallback)
        {
            switch (textHAlign)
            {
                case HAlign.Left: return ContentAlignment.MiddleLeft;
                case HAlign.Center: return ContentAlignment.MiddleCenter;
                case HAlign.Right: return ContentAlignment.MiddleRight;
                default: return fallback;
            }
        }

        internal HorizontalAlignment HorizontalAlignment(HorizontalAlignment fallback)
        {
            switch (textHAlign)
            {
                case HAlign.Left: return System.Windows.Forms.HorizontalAlignment.Left;
                case HAlign.Center: return System.Windows.Forms.HorizontalAlignment.Center;
                case HAlign.Right: return System.Windows.Forms.HorizontalAlignment.Right;
                default: return fallback;
            }
        }

        /// <summary>Copies the set colours and font onto a control.</summary>
        internal virtual void ApplyTo(Control control)
        {
            if (control == null)
                return;
            if (!backColor.IsEmpty)
            {
                // Controls that cannot show a see-through colour refuse it; they keep theirs.
                try { control.BackColor = backColor; } catch (ArgumentException) { }
            }
            if (!foreColor.IsEmpty)
                control.ForeColor = foreColor;
        }

        /// <summary>Copies the set colours, alignment and font onto a grid cell style.</summary>
        internal virtual void ApplyTo(DataGridViewCellStyle style)
        {
            if (!backColor.IsEmpty && backColor.A == 255)
                style.BackColor = backColor;
            if (!foreColor.IsEmpty)
                style.ForeColor = foreColor;
            switch (textHAlign)
            {
                case HAlign.Left: style.Alignment = DataGridViewContentAlignment.MiddleLeft; break;
                case HAlign.Center: style.Alignment = DataGridViewContentAlignment.MiddleCenter; break;
                case HAlign.Right: style.Alignment = DataGridViewContentAlignment.MiddleRight; break;
            }
        }

        /// <summary>Fills a rectangle with the back colour (and gradient colour when set).</summary>
        internal void PaintBackground(Graphics g, Rectangle r)
        {
            if (backColor.IsEmpty || r.Width <= 0 || r.Height <= 0)
                return;
            // A vertical gradient is drawn whenever BackColor2 is set, whatever BackGradientStyle
            // and BackGradientAlignment say. Infragistics blends towards BackColor2 only when
            // BackGradientStyle picks a gradient.
            if (!backColor2.IsEmpty)
            {
                using (var brush = new System.Drawing.Drawing2D.LinearGradientBrush(r, backColor, backColor2, 90f))
                    g.FillRectangle(brush, r);
            }
            else
            {
                using (var brush = new SolidBrush(backColor))
                    g.FillRectangle(brush, r);
            }
        }
    }

    /// <summary>A stand-alone appearance, as created in InitializeComponent.</summary>
    public class Appearance : AppearanceBase
    {
        private readonly FontData fontData = new FontData();

        public Appearance()
        {
            fontData.Changed += (s, e) => NotifyPropChange();
        }

        /// <summary>
        /// Of the settings below, only BackColorAlpha (and only its Transparent value), Cursor and
        /// FontData take effect, in ApplyTo. BorderColor2, BorderColor3DBase, ForeColorDisabled,
        /// ForegroundAlpha, the gradient, image placement and trimming values are just stored.
        /// Infragistics uses them when it draws the element.
        /// </summary>
        public Alpha BackColorAlpha { get; set; }
        public GradientAlignment BackGradientAlignment { get; set; }
        public GradientStyle BackGradientStyle { get; set; }
        public Color BorderColor2 { get; set; }
        public Color BorderColor3DBase { get; set; }
        public Cursor Cursor { get; set; }
        public FontData FontData => fontData;
        public Color ForeColorDisabled { get; set; }
        public Alpha ForegroundAlpha { get; set; }
        public ImageBackgroundStyle ImageBackgroundStyle { get; set; }
        public HAlign ImageHAlign { get; set; }
        public VAlign ImageVAlign { get; set; }
        public TextTrimming TextTrimming { get; set; }

        internal override void ApplyTo(Control control)
        {
            if (control == null)
                return;
            if (BackColorAlpha == Alpha.Transparent)
            {
                try { control.BackColor = Color.Transparent; } catch (ArgumentException) { }
            }
            base.ApplyTo(control);
            if (fontData.IsSet)
                control.Font = fontData.Apply(control.Font);
            if (Cursor != null)
                control.Cursor = Cursor;
        }

        internal override void ApplyTo(DataGridViewCellStyle style)
        {
            base.ApplyTo(style);
            if (fontData.IsSet && style.Font != null)
                style.Font = fontData.Apply(style.Font);
        }
    }

    /// <summary>Keeps a control in step with an appearance object assigned to it.</summary>
    internal sealed class AppearanceHolder
    {
        private readonly Control owner;
        private readonly Action onChange;
        private AppearanceBase value;

        internal AppearanceHolder(Control owner, Action onChange = null)
        {
            this.owner = owner;
            this.onChange = onChange;
        }

        internal AppearanceBase Value
        {
            get
            {
                if (value == null)
                    Attach(new Appearance());
                return value;
            }
            set => Attach(value ?? new Appearance());
        }

        internal bool HasValue => value != null;

        private void Attach(AppearanceBase appearance)
        {
            if (value != null)
                value.SubObjectPropChanged -= Changed;
            value = appearance;
            value.SubObjectPropChanged += Changed;
            Changed(value, EventArgs.Empty);
        }

        private void Changed(object sender, EventArgs e)
        {
            if (onChange != null)
                onChange();
            else
                value.ApplyTo(owner);
            owner?.Invalidate();
        }
    }
}
