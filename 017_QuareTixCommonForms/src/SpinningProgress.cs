// SpinningProgress: a busy indicator, a ring of spokes of which one (TransistionSegment) is drawn
// dark and the next ones fading; while AutoIncrement is on, a timer moves it on every
// AutoIncrementFrequency milliseconds. Used by the main program's update progress window.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace QuareTix.Common.Forms
{
    public class SpinningProgress : Control
    {
        private const int Segments = 12;
        private readonly Timer timer = new Timer();
        private int transistionSegment;

        public SpinningProgress()
        {
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.SupportsTransparentBackColor, true);
            BackColor = Color.Transparent;
            ForeColor = Color.DimGray;
            timer.Tick += (s, e) => TransistionSegment++;
            AutoIncrementFrequency = 100D;
            AutoIncrement = true;
        }

        /// <summary>Whether the timer moves the dark spoke on by itself.</summary>
        [DefaultValue(true)]
        public bool AutoIncrement
        {
            get { return timer.Enabled; }
            set { timer.Enabled = value; }
        }

        /// <summary>Milliseconds between two steps while AutoIncrement is on.</summary>
        [DefaultValue(100D)]
        public double AutoIncrementFrequency
        {
            get { return timer.Interval; }
            set { timer.Interval = Math.Max(1, (int)value); }
        }

        /// <summary>The spoke drawn darkest (0 to 11, clockwise from the top); larger values wrap.</summary>
        public int TransistionSegment
        {
            get { return transistionSegment; }
            set { transistionSegment = ((value % Segments) + Segments) % Segments; Invalidate(); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            float radius = Math.Min(Width, Height) / 2f - 2;
            if (radius <= 0) return;
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            e.Graphics.TranslateTransform(Width / 2f, Height / 2f);
            for (int i = 0; i < Segments; i++)
            {
                // Spokes behind the dark one fade out, so the ring seems to turn clockwise.
                int age = (transistionSegment - i + Segments) % Segments;
                int alpha = Math.Max(40, 255 - age * 50);
                double angle = 2 * Math.PI * i / Segments;
                var dir = new PointF((float)Math.Sin(angle), (float)-Math.Cos(angle));
                using (var pen = new Pen(Color.FromArgb(alpha, ForeColor), Math.Max(2f, radius / 5)) { StartCap = LineCap.Round, EndCap = LineCap.Round })
                {
                    e.Graphics.DrawLine(pen, dir.X * radius / 2, dir.Y * radius / 2, dir.X * radius, dir.Y * radius);
                }
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) timer.Dispose();
            base.Dispose(disposing);
        }
    }
}
