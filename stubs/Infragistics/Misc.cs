// Replacement written for QuareTix PV: the Infragistics.Win.Misc controls (group box, panel,
// label, button) as WinForms controls that apply the appearances the forms set.
// Own code, written from the project's callers.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Infragistics.Win.Misc
{
    public enum GroupBoxBorderStyle
    {
        Default, None, Rectangular3D, RectangularInset, RectangularSolid, RectangularDoubleSolid, Rounded,
        RoundedSolid, RoundedSoft, Office2003, FlatControlDark, HeaderLine, HeaderDoubleSolid, RectangularDoubleInset, Rounded3
    }

    /// <summary>A frame with a caption (Text) around its child controls.</summary>
    public class UltraGroupBox : UltraControlBase
    {
        private readonly AppearanceHolder contentAreaAppearance;
        private readonly AppearanceHolder headerAppearance;
        private GroupBoxBorderStyle borderStyle;

        public UltraGroupBox()
        {
            contentAreaAppearance = new AppearanceHolder(this, Invalidate);
            headerAppearance = new AppearanceHolder(this, Invalidate);
            Size = new Size(200, 110);
        }

        public GroupBoxBorderStyle BorderStyle
        {
            get => borderStyle;
            set { borderStyle = value; PerformLayout(); Invalidate(); }
        }

        public AppearanceBase ContentAreaAppearance { get => contentAreaAppearance.Value; set => contentAreaAppearance.Value = value; }
        public AppearanceBase HeaderAppearance { get => headerAppearance.Value; set => headerAppearance.Value = value; }
        public UIElementBorderStyle HeaderBorderStyle { get; set; }

        private int HeaderHeight => string.IsNullOrEmpty(Text) ? 4 : Font.Height + 2;

        public override Rectangle DisplayRectangle
        {
            get
            {
                var r = ClientRectangle;
                int frame = borderStyle == GroupBoxBorderStyle.None ? 0 : 3;
                r = new Rectangle(r.X + frame, r.Y + HeaderHeight, r.Width - 2 * frame, r.Height - HeaderHeight - frame);
                return new Rectangle(r.X + Padding.Left, r.Y + Padding.Top, Math.Max(0, r.Width - Padding.Horizontal), Math.Max(0, r.Height - Padding.Vertical));
            }
        }

        protected override void OnTextChanged(EventArgs e)
        {
            base.OnTextChanged(e);
            PerformLayout();
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            var g = e.Graphics;
            int header = HeaderHeight;
            var content = new Rectangle(0, header / 2, Width - 1, Height - header / 2 - 1);
            if (contentAreaAppearance.HasValue)
                ContentAreaAppearance.PaintBackground(g, new Rectangle(1, header, Width - 2, Height - header - 1));

            Color borderColor = !Appearance.BorderColor.IsEmpty ? Appearance.BorderColor : SystemColors.ControlDark;
            if (borderStyle != GroupBoxBorderStyle.None)
            {
                using (var pen = new Pen(borderColor))
                {
                    if (borderStyle == GroupBoxBorderStyle.HeaderLine || borderStyle == GroupBoxBorderStyle.HeaderDoubleSolid)
                        g.DrawLine(pen, 0, header / 2, Width - 1, header / 2);
                    else
                        g.DrawRectangle(pen, content);
                }
            }

            if (!string.IsNullOrEmpty(Text))
            {
                var size = TextRenderer.MeasureText(g, Text, Font);
                var textRect = new Rectangle(6, 0, Math.Min(size.Width, Math.Max(0, Width - 12)), size.Height);
                Color back = !HeaderAppearance.BackColor.IsEmpty ? HeaderAppearance.BackColor : (BackColor.A == 255 ? BackColor : SystemColors.Control);
                using (var brush = new SolidBrush(back))
                    g.FillRectangle(brush, textRect);
                Color fore = !HeaderAppearance.ForeColor.IsEmpty ? HeaderAppearance.ForeColor : ForeColor;
                TextRenderer.DrawText(g, Text, Font, textRect, fore, TextFormatFlags.Left | TextFormatFlags.EndEllipsis);
            }
            base.OnPaint(e);
        }
    }

    /// <summary>A scrollable panel; children go into <see cref="ClientArea"/> (the panel itself).</summary>
    public class UltraPanel : Panel
    {
        private readonly AppearanceHolder appearance;
        private UIElementBorderStyle borderStyle;

        public UltraPanel()
        {
            appearance = new AppearanceHolder(this);
        }

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }

        public new UIElementBorderStyle BorderStyle
        {
            get => borderStyle;
            set
            {
                borderStyle = value;
                base.BorderStyle = value == UIElementBorderStyle.None || value == UIElementBorderStyle.Default
                    ? System.Windows.Forms.BorderStyle.None
                    : value == UIElementBorderStyle.Inset || value == UIElementBorderStyle.InsetSoft ? System.Windows.Forms.BorderStyle.Fixed3D : System.Windows.Forms.BorderStyle.FixedSingle;
            }
        }

        public Control ClientArea => this;
    }

    /// <summary>A label whose colours, font and alignment come from its appearance.</summary>
    public class UltraLabel : Label
    {
        private readonly AppearanceHolder appearance;

        public UltraLabel()
        {
            appearance = new AppearanceHolder(this, ApplyAppearance);
            AutoSize = false;
        }

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }

        public bool WrapText { get; set; } = true;

        private void ApplyAppearance()
        {
            Appearance.ApplyTo(this);
            TextAlign = Appearance.TextAlignment(ContentAlignment.TopLeft);
            var img = Appearance.ResolveImage(ImageList);
            if (img != null)
                Image = img;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            if (WrapText)
            {
                base.OnPaint(e);
                return;
            }
            Appearance.PaintBackground(e.Graphics, ClientRectangle);
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, Enabled ? ForeColor : SystemColors.GrayText,
                TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.VerticalCenter | Align(TextAlign));
        }

        private static TextFormatFlags Align(ContentAlignment a)
        {
            if (a == ContentAlignment.TopCenter || a == ContentAlignment.MiddleCenter || a == ContentAlignment.BottomCenter)
                return TextFormatFlags.HorizontalCenter;
            if (a == ContentAlignment.TopRight || a == ContentAlignment.MiddleRight || a == ContentAlignment.BottomRight)
                return TextFormatFlags.Right;
            return TextFormatFlags.Left;
        }
    }

    /// <summary>A button showing the image of its normal, hot-tracked or pressed appearance.</summary>
    public class UltraButtonBase : Button
    {
        private readonly AppearanceHolder appearance;
        private readonly AppearanceHolder hotTrackAppearance;
        private readonly AppearanceHolder pressedAppearance;
        private bool hot, pressed;

        public UltraButtonBase()
        {
            appearance = new AppearanceHolder(this, UpdateLook);
            hotTrackAppearance = new AppearanceHolder(this, UpdateLook);
            pressedAppearance = new AppearanceHolder(this, UpdateLook);
        }

        public AppearanceBase Appearance { get => appearance.Value; set => appearance.Value = value; }
        public AppearanceBase HotTrackAppearance { get => hotTrackAppearance.Value; set => hotTrackAppearance.Value = value; }
        public AppearanceBase PressedAppearance { get => pressedAppearance.Value; set => pressedAppearance.Value = value; }

        public DefaultableBoolean UseHotTracking { get; set; }
        public DefaultableBoolean UseOsThemes { get; set; }

        private UIElementButtonStyle buttonStyle;
        public UIElementButtonStyle ButtonStyle
        {
            get => buttonStyle;
            set
            {
                buttonStyle = value;
                bool flat = value == UIElementButtonStyle.Borderless || value == UIElementButtonStyle.FlatBorderless
                    || value == UIElementButtonStyle.Flat || value == UIElementButtonStyle.OfficeXPToolbarButton;
                FlatStyle = flat ? FlatStyle.Flat : FlatStyle.Standard;
                if (flat)
                    FlatAppearance.BorderSize = value == UIElementButtonStyle.Flat ? 1 : 0;
            }
        }

        private Size imageSize;
        public Size ImageSize { get => imageSize; set { imageSize = value; UpdateLook(); } }

        private void UpdateLook()
        {
            if (!appearance.HasValue && !hotTrackAppearance.HasValue && !pressedAppearance.HasValue)
                return;
            AppearanceBase current = Appearance;
            if (pressed && pressedAppearance.HasValue && PressedAppearance.Image != null)
                current = PressedAppearance;
            else if (hot && UseHotTracking != DefaultableBoolean.False && hotTrackAppearance.HasValue && HotTrackAppearance.Image != null)
                current = HotTrackAppearance;

            Appearance.ApplyTo(this);
            Image img = current.ResolveImage(ImageList) ?? Appearance.ResolveImage(ImageList);
            if (img != null && !imageSize.IsEmpty && img.Size != imageSize)
                img = new Bitmap(img, imageSize);
            Image = img;
            TextAlign = Appearance.TextAlignment(ContentAlignment.MiddleCenter);
        }

        protected override void OnMouseEnter(EventArgs e) { hot = true; UpdateLook(); base.OnMouseEnter(e); }
        protected override void OnMouseLeave(EventArgs e) { hot = false; pressed = false; UpdateLook(); base.OnMouseLeave(e); }
        protected override void OnMouseDown(MouseEventArgs e) { pressed = true; UpdateLook(); base.OnMouseDown(e); }
        protected override void OnMouseUp(MouseEventArgs e) { pressed = false; UpdateLook(); base.OnMouseUp(e); }
    }

    public class UltraButton : UltraButtonBase
    {
        private bool acceptsFocus = true;

        /// <summary>False keeps the focus where it is when the button is clicked.</summary>
        public bool AcceptsFocus
        {
            get => acceptsFocus;
            set { acceptsFocus = value; SetStyle(ControlStyles.Selectable, value); }
        }

        public bool ShowFocusRect { get; set; } = true;
        public bool ShowOutline { get; set; } = true;

        protected override bool ShowFocusCues => ShowFocusRect && base.ShowFocusCues;
    }
}
