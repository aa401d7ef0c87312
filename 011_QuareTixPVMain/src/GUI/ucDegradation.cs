/*
 * Edits the degradation settings of one module area and draws its remaining-power curve. Load
 * copies the area's values into the editors while the loading flag is set. After that, every edit
 * writes all values back to the area and redraws. The same DrawChart feeds both the on-screen
 * picture and the report bitmap of SaveChart, using a yearly Moduldegradation table over 25 years.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Module degradation of a module area (PV field and 3D pages, report picture): linear or
    /// logarithmic, the remaining power after Jahr1/Jahr2 years, and its curve (Moduldegradation).
    /// </summary>
    public class ucDegradation : UserControl
    {
        /// <summary>
        /// Sets both the number of table rows and the shortest x axis of the chart.
        /// </summary>
        private const int Years = 25;
        private readonly ComboBox cbMode;
        private readonly NumericUpDown numJahr1;
        private readonly NumericUpDown numVerlust1;
        private readonly NumericUpDown numJahr2;
        private readonly NumericUpDown numVerlust2;
        private readonly PictureBox chart;
        private ModuleArea area;
        /// <summary>
        /// Without this flag, each editor assignment in Load would fire OnInputChanged and write
        /// the still-unloaded editors' old values into the new area.
        /// </summary>
        private bool loading;

        public ucDegradation()
        {
            cbMode = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 150 };
            // The items are the enum values themselves, so SelectedItem can be cast straight back
            // in OnInputChanged.
            cbMode.Items.AddRange(new object[] { ModuleArea.Moduldegradation.Linear, ModuleArea.Moduldegradation.Logarithmisch });
            numJahr1 = NewEditor(0, 100);
            numVerlust1 = NewEditor(0, 100);
            numJahr2 = NewEditor(0, 100);
            numVerlust2 = NewEditor(0, 100);

            var inputs = new TableLayoutPanel { Dock = DockStyle.Top, AutoSize = true, ColumnCount = 4 };
            inputs.Controls.Add(cbMode, 0, 0);
            inputs.SetColumnSpan(cbMode, 4);
            inputs.Controls.Add(new Label { Text = Resources.RS_Jahre, AutoSize = true }, 0, 1);
            inputs.Controls.Add(numJahr1, 1, 1);
            inputs.Controls.Add(new Label { Text = Resources.RS_Verlust + " %", AutoSize = true }, 2, 1);
            inputs.Controls.Add(numVerlust1, 3, 1);
            inputs.Controls.Add(new Label { Text = Resources.RS_Jahre, AutoSize = true }, 0, 2);
            inputs.Controls.Add(numJahr2, 1, 2);
            inputs.Controls.Add(new Label { Text = Resources.RS_Verlust + " %", AutoSize = true }, 2, 2);
            inputs.Controls.Add(numVerlust2, 3, 2);

            chart = new PictureBox { Dock = DockStyle.Fill };
            chart.Resize += (s, e) => RefreshChart();
            // Inputs are added last, so they dock to the top first and the chart fills the
            // remaining space.
            Controls.Add(chart);
            Controls.Add(inputs);

            cbMode.SelectedIndexChanged += OnInputChanged;
            foreach (var editor in new[] { numJahr1, numVerlust1, numJahr2, numVerlust2 })
            {
                editor.ValueChanged += OnInputChanged;
            }
        }

        private static NumericUpDown NewEditor(int min, int max)
        {
            // With one decimal place, the year editors accept fractions; OnInputChanged truncates
            // them, so 12.7 years is stored as 12.
            return new NumericUpDown { Minimum = min, Maximum = max, DecimalPlaces = 1, Width = 60 };
        }

        /// <summary>Shows the degradation of this area; edits are written to it at once.</summary>
        public void Load(ModuleArea moduleArea)
        {
            area = moduleArea;
            if (area == null)
            {
                return;
            }
            loading = true;
            cbMode.SelectedItem = area.IdxModuldegradation;
            // Assigning a Value outside Minimum..Maximum throws, so stored values are clamped
            // first; for example, 120 becomes 100.
            numJahr1.Value = Clamp(numJahr1, area.Jahr1.Value);
            numVerlust1.Value = Clamp(numVerlust1, area.Verlust1.Value);
            numJahr2.Value = Clamp(numJahr2, area.Jahr2.Value);
            numVerlust2.Value = Clamp(numVerlust2, area.Verlust2.Value);
            loading = false;
            // Runs after loading is cleared, so the enabled state follows the loaded mode.
            EnableInputs();
            RefreshChart();
        }

        /// <summary>The degradation curve of an area as a picture (report).</summary>
        public Bitmap SaveChart(ModuleArea moduleArea)
        {
            return DrawChart(moduleArea, 600, 300);
        }

        private static decimal Clamp(NumericUpDown editor, double value)
        {
            // A double beyond decimal's range makes the cast throw OverflowException before
            // clamping.
            return Math.Max(editor.Minimum, Math.Min(editor.Maximum, (decimal)value));
        }

        private void OnInputChanged(object sender, EventArgs e)
        {
            if (loading || area == null)
            {
                return;
            }
            // Any single change rewrites all five values from the editors.
            area.IdxModuldegradation = (ModuleArea.Moduldegradation)cbMode.SelectedItem;
            area.Jahr1.Value = (int)numJahr1.Value;
            area.Verlust1.Value = (double)numVerlust1.Value;
            area.Jahr2.Value = (int)numJahr2.Value;
            area.Verlust2.Value = (double)numVerlust2.Value;
            EnableInputs();
            RefreshChart();
        }

        private void EnableInputs()
        {
            // The second year/loss pair is only editable in logarithmic mode; with no area loaded,
            // both are disabled.
            bool logarithmic = area != null && area.IdxModuldegradation == ModuleArea.Moduldegradation.Logarithmisch;
            numJahr2.Enabled = logarithmic;
            numVerlust2.Enabled = logarithmic;
        }

        private void RefreshChart()
        {
            // Very small sizes are skipped: after the 40-pixel margins the plot would be tiny or
            // negative, and a zero-sized Bitmap cannot be created.
            if (area == null || chart.Width < 50 || chart.Height < 50)
            {
                return;
            }
            // The replaced bitmap is disposed only after the new one is assigned, so the
            // PictureBox never shows a disposed image.
            var old = chart.Image;
            chart.Image = DrawChart(area, chart.Width, chart.Height);
            if (old != null)
            {
                old.Dispose();
            }
        }

        private static Bitmap DrawChart(ModuleArea moduleArea, int width, int height)
        {
            // Leistung is plotted as a percentage, with 100 at the top edge of the plot.
            DataTable table = new Moduldegradation(moduleArea, Moduldegradation.Schrittweite.Jaehrlich).GenerateDataTable(Years);
            var points = table.Rows.Cast<DataRow>()
                .Select(r => new PointF(Convert.ToSingle(r["Jahre"]), Convert.ToSingle(r["Leistung"]))).ToList();
            var bmp = new Bitmap(width, height);
            using (var g = Graphics.FromImage(bmp))
            {
                g.Clear(Color.White);
                const int margin = 30;
                // The x axis spans at least 25 years, and more if the table reaches further; an
                // empty table gives 25.
                float maxYears = Math.Max(Years, points.Count == 0 ? 1 : points.Max(p => p.X));
                // The bottom of the y axis is at most 80 %, so 100 - minPower is at least 20 and
                // never zero. A curve reaching 72 % gives a 72–100 axis, while one staying above
                // 90 % still gives 80–100.
                float minPower = Math.Min(80, points.Count == 0 ? 80 : points.Min(p => p.Y));
                // There are 30 pixels on the left for the percent labels, 30 at the bottom for the
                // year label, and 10 at the top and right.
                var plot = new RectangleF(margin, 10, width - margin - 10, height - margin - 10);
                g.DrawRectangle(Pens.Gray, plot.X, plot.Y, plot.Width, plot.Height);
                using (var font = new Font(FontFamily.GenericSansSerif, 8))
                {
                    g.DrawString("100 %", font, Brushes.Black, 0, plot.Top);
                    g.DrawString(minPower.ToString("0") + " %", font, Brushes.Black, 0, plot.Bottom - 10);
                    g.DrawString(maxYears.ToString("0") + " " + Resources.RS_Jahre, font, Brushes.Black, plot.Right - 60, plot.Bottom + 2);
                }
                // For a 600×300 bitmap the plot is 560×260. Year 12.5 of 25 maps to x = 30 +
                // 0.5·560 = 310, and 90 % on an 80–100 axis maps to y = 10 + 10/20·260 = 140.
                var scaled = points.Select(p => new PointF(
                    plot.Left + p.X / maxYears * plot.Width,
                    plot.Top + (100 - p.Y) / (100 - minPower) * plot.Height)).ToArray();
                // DrawLines needs at least two points.
                if (scaled.Length > 1)
                {
                    g.DrawLines(Pens.Blue, scaled);
                }
            }
            // The caller owns the bitmap: RefreshChart disposes the replaced ones, and SaveChart
            // hands it to its caller.
            return bmp;
        }
    }
}
