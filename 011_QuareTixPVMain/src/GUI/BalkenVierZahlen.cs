/*
 * Draws four ordered limits as a horizontal bar with a 16-tick scale and places an editable number
 * box above each limit's mark. Each of the four editors sends ValueChanged into PaintModulanzahl.
 * That method first ties each editor's allowed range to its neighbours, so the values stay in the
 * order absolute minimum, relative minimum, relative maximum, absolute maximum. It then redraws
 * the bar into a new bitmap and moves the editors to their marks. The field stepWidth is set while
 * painting and read by ValueToPosition, so positions are computed only after the scale is laid
 * out.
 */
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI
{
	public class BalkenVierZahlen : UserControl
	{
		/// <summary>
		/// Pixels per scale step of 10 units; it is recomputed on every repaint.
		/// </summary>
		private double stepWidth;

		private IContainer components;

		private UltraNumericEditor absMaxEditor;

		private UltraNumericEditor relMaxEditor;

		private UltraNumericEditor relMinEditor;

		private UltraNumericEditor absMinEditor;

		private PictureBox barPictureBox;

		public double AbsMax
		{
			get
			{
				return Convert.ToDouble(absMaxEditor.Value);
			}
			set
			{
				absMaxEditor.Value = value;
			}
		}

		public double AbsMin
		{
			get
			{
				return Convert.ToDouble(absMinEditor.Value);
			}
			set
			{
				absMinEditor.Value = value;
			}
		}

		/// <summary>
		/// Lower bound of the absolute minimum, and also the value at the left end of the scale,
		/// used both for tick labels and by ValueToPosition.
		/// </summary>
		public double From
		{
			get
			{
				return Convert.ToDouble(absMinEditor.MinValue);
			}
			set
			{
				absMinEditor.MinValue = value;
			}
		}

		/// <summary>
		/// Write-only; it toggles the four editors but leaves the bar picture as it is.
		/// </summary>
		public bool IsEnabled
		{
			set
			{
				absMaxEditor.Enabled = value;
				relMaxEditor.Enabled = value;
				relMinEditor.Enabled = value;
				absMinEditor.Enabled = value;
			}
		}

		public double RelMax
		{
			get
			{
				return Convert.ToDouble(relMaxEditor.Value);
			}
			set
			{
				relMaxEditor.Value = value;
			}
		}

		public double RelMin
		{
			get
			{
				return Convert.ToDouble(relMinEditor.Value);
			}
			set
			{
				relMinEditor.Value = value;
			}
		}

		/// <summary>
		/// Upper bound of the absolute maximum; UpdateLimits never overwrites it, yet the drawn
		/// scale still ends at From + 150 whatever this value is.
		/// </summary>
		public double To
		{
			get
			{
				return Convert.ToDouble(absMaxEditor.MaxValue);
			}
			set
			{
				absMaxEditor.MaxValue = value;
			}
		}

		public BalkenVierZahlen()
		{
			components = null;
			// InitializeComponent must run before painting, because painting reads the editors and
			// the picture box size.
			InitializeComponent();
			QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);
			PaintModulanzahl();
		}

		public void PaintModulanzahl()
		{
			// Limits are chained before drawing so each editor accepts only values between its
			// neighbours, for example relMin between absMin and relMax.
			UpdateLimits();
			Bitmap bitmap = new Bitmap(barPictureBox.Width, barPictureBox.Height);
			using (Graphics graphics = Graphics.FromImage(bitmap))
			{
				SolidBrush solidBrush = new SolidBrush(QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BordersMainMenuFonts);
				// Changes the width of the pen held by ColorsPV.Instance, which then outlines the
				// yellow bar.
				QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.PenYellow.Width = 1f;
				Pen myPen = new Pen(solidBrush);
				myPen.Width = 3f;
				Pen pen = new Pen(solidBrush);
				pen.Width = 1f;
				int barEnd = barPictureBox.Width - 8;
				graphics.Clear(Color.White);
				graphics.DrawRectangle(QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.PenYellow, 4, 35, barEnd - 4, 10);
				graphics.FillRectangle(QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BrushYellow, 4, 35, barEnd - 4, 10);
				// Integer division happens before the assignment to double: a barEnd of 192 gives
				// 12, so tick 15 sits at 4 + 180 = 184, short of barEnd.
				stepWidth = barEnd / 15;
				for (int i = 0; i <= 15; i++)
				{
					int tickX = 4 + Convert.ToInt32(stepWidth * (double)i);
					graphics.DrawLine(pen, new Point(tickX, 50), new Point(tickX, 52));
					// Labels run From, From + 10, up to From + 150, each drawn 5 px left of its
					// tick.
					graphics.DrawString((From + (double)i * 10.0).ToString(), QuareTix.Common.Forms.GuiConfig.Instance.SmallFont, solidBrush, new PointF((float)(tickX - 5), 55f));
				}
				// The red zone is painted over the yellow bar; absolute limits get the 3 px marker
				// pen, relative limits the 1 px pen.
				int absMinX = ValueToPosition(absMinEditor.Value);
				graphics.FillRectangle(QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BrushRed, 4, 35, absMinX - 4, 10);
				graphics.DrawLine(myPen, new Point(absMinX, 28), new Point(absMinX, 45));
				PlaceEditor(absMinEditor, absMinX);
				int relMinX = ValueToPosition(relMinEditor.Value);
				PlaceEditor(relMinEditor, relMinX);
				int relMaxX = ValueToPosition(relMaxEditor.Value);
				graphics.FillRectangle(QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BrushGreen, relMinX, 35, relMaxX - relMinX, 10);
				graphics.DrawLine(pen, new Point(relMinX, 31), new Point(relMinX, 45));
				graphics.DrawLine(pen, new Point(relMaxX, 31), new Point(relMaxX, 45));
				PlaceEditor(relMaxEditor, relMaxX);
				int absMaxX = ValueToPosition(absMaxEditor.Value);
				graphics.FillRectangle(QuareTix.PV.Main.ProgramConfiguration.ColorsPV.Instance.BrushRed, absMaxX, 35, barEnd - absMaxX, 10);
				graphics.DrawLine(myPen, new Point(absMaxX, 28), new Point(absMaxX, 45));
				PlaceEditor(absMaxEditor, absMaxX);
				// Editors are first placed at their own marks; ArrangeEditors then pushes apart
				// any that collide.
				ArrangeEditors();
				myPen.Dispose();
				pen.Dispose();
				solidBrush.Dispose();
			}
			// The new bitmap is assigned before the old one is disposed, so the picture box never
			// holds a disposed image.
			Image oldImage = barPictureBox.Image;
			barPictureBox.Image = bitmap;
			if (oldImage != null)
			{
				oldImage.Dispose();
			}
		}

		/// <summary>
		/// Handles rejected input by assigning the editor's Value back to itself.
		/// </summary>
		private void Editor_ValidationError(object sender, ValidationErrorEventArgs e)
		{
			UltraNumericEditor ultraNumericEditor = (UltraNumericEditor)sender;
			ultraNumericEditor.Value = ultraNumericEditor.Value;
		}

		private void Editor_ValueChanged(object sender, EventArgs e)
		{
			// Each value change repaints, which also updates the neighbour limits and the editor
			// positions.
			PaintModulanzahl();
		}

		/// <summary>
		/// Maps a value onto the bar, taking From as the left end and 10 per tick step. With
		/// From 30 and stepWidth 12, a value of 50 gives 2 steps, so 4 + 24 = 28 px.
		/// </summary>
		private int ValueToPosition(object value)
		{
			double steps = (Convert.ToDouble(value) - From) / 10.0;
			return 4 + Convert.ToInt32(stepWidth * steps);
		}

		/// <summary>
		/// True when right starts before left ends, for example left at 100 with width 40 and right
		/// at 130.
		/// </summary>
		private bool Overlaps(UltraNumericEditor left, UltraNumericEditor right)
		{
			int overlap = left.Left + left.Width - right.Left;
			return overlap > 0;
		}

		private void ArrangeEditors()
		{
			// The relative pair splits its overlap: relMin at 100 with width 40 and relMax at 130
			// move to 95 and 135. An odd overlap such as 11 moves each by 5 and leaves 1 px.
			int overlap = relMinEditor.Left + relMinEditor.Width - relMaxEditor.Left;
			if (overlap > 0)
			{
				relMinEditor.Left -= overlap / 2;
				relMaxEditor.Left += overlap / 2;
			}
			overlap = absMinEditor.Left + absMinEditor.Width - relMinEditor.Left;
			if (overlap > 0)
			{
				absMinEditor.Left -= overlap;
			}
			overlap = relMaxEditor.Left + relMaxEditor.Width - absMaxEditor.Left;
			if (overlap > 0)
			{
				absMaxEditor.Left += overlap;
			}
			// If absMin ends up left of 0, the chain shifts right by that amount, carrying a
			// neighbour only while it still overlaps.
			int shift = absMinEditor.Left;
			if (shift < 0)
			{
				shift = Math.Abs(shift);
				absMinEditor.Left += shift;
				if (Overlaps(absMinEditor, relMinEditor))
				{
					relMinEditor.Left += shift;
				}
				if (Overlaps(relMinEditor, relMaxEditor))
				{
					relMaxEditor.Left += shift;
				}
				if (Overlaps(relMaxEditor, absMaxEditor))
				{
					absMaxEditor.Left += shift;
				}
			}
			// The same cascade runs from the right edge of the picture box, moving leftward.
			overlap = absMaxEditor.Left + absMaxEditor.Width - barPictureBox.Width;
			if (overlap > 0)
			{
				absMaxEditor.Left -= overlap;
				if (Overlaps(relMaxEditor, absMaxEditor))
				{
					relMaxEditor.Left -= overlap;
				}
				if (Overlaps(relMinEditor, relMaxEditor))
				{
					relMinEditor.Left -= overlap;
				}
				if (Overlaps(absMinEditor, relMinEditor))
				{
					absMinEditor.Left -= overlap;
				}
			}
		}

		/// <summary>
		/// Sets the editor's left edge 20 px left of the mark, then clamps it inside the picture
		/// box, so near the bar ends an editor is no longer aligned with its mark.
		/// </summary>
		private void PlaceEditor(UltraNumericEditor editor, int position)
		{
			editor.Left = position - 20;
			if (editor.Left < 0)
			{
				editor.Left = 0;
			}
			if (editor.Left + editor.Width > barPictureBox.Width)
			{
				editor.Left = barPictureBox.Width - editor.Width;
			}
		}

		/// <summary>
		/// Each MinValue or MaxValue set here becomes the neighbour's current Value; From and To
		/// are left as the outer bounds.
		/// </summary>
		private void UpdateLimits()
		{
			absMinEditor.MaxValue = relMinEditor.Value;
			relMinEditor.MinValue = absMinEditor.Value;
			relMinEditor.MaxValue = relMaxEditor.Value;
			relMaxEditor.MinValue = relMinEditor.Value;
			relMaxEditor.MaxValue = absMaxEditor.Value;
			absMaxEditor.MinValue = relMaxEditor.Value;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Creates the four editors and the picture box, applies their resources, and wires all
		/// four editors to the same ValueChanged and ValidationError handlers; the absolute minimum
		/// starts with the range -2147 to 2147.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(BalkenVierZahlen));
			absMaxEditor = new UltraNumericEditor();
			relMaxEditor = new UltraNumericEditor();
			relMinEditor = new UltraNumericEditor();
			absMinEditor = new UltraNumericEditor();
			barPictureBox = new PictureBox();
			((System.ComponentModel.ISupportInitialize)absMaxEditor).BeginInit();
			((System.ComponentModel.ISupportInitialize)relMaxEditor).BeginInit();
			((System.ComponentModel.ISupportInitialize)relMinEditor).BeginInit();
			((System.ComponentModel.ISupportInitialize)absMinEditor).BeginInit();
			((System.ComponentModel.ISupportInitialize)barPictureBox).BeginInit();
			SuspendLayout();
			absMaxEditor.AlwaysInEditMode = true;
			componentResourceManager.ApplyResources(absMaxEditor, "output_gui_balkenVierZahlen_uneSum");
			absMaxEditor.BorderStyle = UIElementBorderStyle.Etched;
			absMaxEditor.DisplayStyle = EmbeddableElementDisplayStyle.Office2007;
			absMaxEditor.MaskInput = "43333333";
			absMaxEditor.Name = "absMaxEditor";
			absMaxEditor.NumericType = NumericType.Double;
			absMaxEditor.PromptChar = ' ';
			absMaxEditor.UseOsThemes = DefaultableBoolean.False;
			absMaxEditor.ValueChanged += Editor_ValueChanged;
			absMaxEditor.ValidationError += Editor_ValidationError;
			relMaxEditor.AlwaysInEditMode = true;
			componentResourceManager.ApplyResources(relMaxEditor, "output_gui_balkenVierZahlen_pMaxPan");
			relMaxEditor.BorderStyle = UIElementBorderStyle.Solid;
			relMaxEditor.MaskInput = "43333333";
			relMaxEditor.Name = "relMaxEditor";
			relMaxEditor.NumericType = NumericType.Double;
			relMaxEditor.PromptChar = ' ';
			relMaxEditor.UseOsThemes = DefaultableBoolean.False;
			relMaxEditor.ValueChanged += Editor_ValueChanged;
			relMaxEditor.ValidationError += Editor_ValidationError;
			relMinEditor.AlwaysInEditMode = true;
			componentResourceManager.ApplyResources(relMinEditor, "output_gui_balkenVierZahlen_pMaxSys");
			relMinEditor.MaskInput = "43333333";
			relMinEditor.Name = "relMinEditor";
			relMinEditor.NumericType = NumericType.Double;
			relMinEditor.PromptChar = ' ';
			relMinEditor.ValueChanged += Editor_ValueChanged;
			relMinEditor.ValidationError += Editor_ValidationError;
			absMinEditor.AlwaysInEditMode = true;
			componentResourceManager.ApplyResources(absMinEditor, "output_gui_balkenVierZahlen_minWirkBereich");
			absMinEditor.MaskInput = "43333333";
			absMinEditor.MaxValue = 2147;
			absMinEditor.MinValue = -2147;
			absMinEditor.Name = "absMinEditor";
			absMinEditor.NumericType = NumericType.Double;
			absMinEditor.PromptChar = ' ';
			absMinEditor.ValueChanged += Editor_ValueChanged;
			absMinEditor.ValidationError += Editor_ValidationError;
			componentResourceManager.ApplyResources(barPictureBox, "balkenVierZahlen_balkenVierZahlen_bitMap");
			barPictureBox.Name = "barPictureBox";
			barPictureBox.TabStop = false;
			componentResourceManager.ApplyResources(this, "output_gui_balkenVierZahlen_sizeDimension");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(absMaxEditor);
			Controls.Add(relMaxEditor);
			Controls.Add(relMinEditor);
			Controls.Add(absMinEditor);
			Controls.Add(barPictureBox);
			Name = "BalkenVierZahlen";
			((System.ComponentModel.ISupportInitialize)absMaxEditor).EndInit();
			((System.ComponentModel.ISupportInitialize)relMaxEditor).EndInit();
			((System.ComponentModel.ISupportInitialize)relMinEditor).EndInit();
			((System.ComponentModel.ISupportInitialize)absMinEditor).EndInit();
			((System.ComponentModel.ISupportInitialize)barPictureBox).EndInit();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
