/*
 * Dialog that edits one climate value, the loss from deviation from the standard spectrum, held by
 * the shared model's climate object. The spin box is filled from that value when the form is
 * built, and only the OK click handler writes it back. Cancel leaves the model untouched. The
 * save-default and load-default handlers both borrow the model: they put a value into it for the
 * defaults writer or reader and restore the kept value in a finally block, so the loaded or saved
 * value appears only in the spin box until OK.
 */
using System;
using System.Windows.Forms;
using QuareTix.PV.Main.Serialization;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Climate parameters of the simulation (system page): the loss by deviation from the standard
    /// spectrum; saved as or loaded from the user defaults. Written to the project on OK only.
    /// </summary>
    public class FormVerlusteMeteo : Form
    {
        /// <summary>
        /// The climate object taken from the shared model instance; writes to its spectrum value
        /// are undone in the default handlers so that only OK changes it.
        /// </summary>
        private readonly MeteoModel meteo;
        private readonly NumericUpDown edtSpektrum;

        public FormVerlusteMeteo()
        {
            meteo = ModelClass.Instance.Meteo;
            Text = Resources.RS_Abweichung_vom_Standardspektrum;
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            var value = meteo.VerlusteDurchSpektrumsAbweichung;
            // The maximum is raised to the minimum when the stored maximum is lower, so the range
            // is never inverted; for example, Min 0 and Max -5 give a range of 0 to 0.
            edtSpektrum = new NumericUpDown { DecimalPlaces = 1, Width = 80, Minimum = (decimal)value.Min, Maximum = (decimal)Math.Max(value.Min, value.Max) };
            // Show clamps the value first, because setting NumericUpDown.Value outside
            // Minimum..Maximum throws.
            Show(value.Value);

            var table = new TableLayoutPanel { ColumnCount = 3, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(8) };
            table.Controls.Add(new Label { Text = value.Caption, AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            table.Controls.Add(edtSpektrum, 1, 0);
            table.Controls.Add(new Label { Text = value.UnitText, AutoSize = true, Anchor = AnchorStyles.Left }, 2, 0);

            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Bottom };
            var btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, AutoSize = true };
            var btnOk = new Button { Text = Resources.RS_Ok, DialogResult = DialogResult.OK, AutoSize = true };
            // This is the only place that writes the spin box value into the project; the button's
            // DialogResult then closes the form.
            btnOk.Click += (s, e) => meteo.VerlusteDurchSpektrumsAbweichung.Value = (double)edtSpektrum.Value;
            var btnSave = new Button { Text = Resources.RS_Speichern + " (" + Resources.RS_Standard + ")", AutoSize = true };
            btnSave.Click += OnSaveDefault;
            var btnLoad = new Button { Text = Resources.RS_Standard, AutoSize = true };
            btnLoad.Click += OnLoadDefault;
            buttons.Controls.AddRange(new Control[] { btnCancel, btnOk, btnSave, btnLoad });
            AcceptButton = btnOk;
            CancelButton = btnCancel;
            Controls.Add(table);
            Controls.Add(buttons);
            GuiConfig.Instance.ConfigureControls(this);
        }

        /// <summary>
        /// Clamps a model value into the spin box range before setting it: with a range of 0 to 20,
        /// a value of 25.3 shows as 20 and -1 shows as 0.
        /// </summary>
        private void Show(double value)
        {
            edtSpektrum.Value = Math.Max(edtSpektrum.Minimum, Math.Min(edtSpektrum.Maximum, (decimal)value));
        }

        // The defaults writer and reader work on the project's climate model: its value is set for
        // the call and put back, so the project changes on OK only.
        private void OnSaveDefault(object sender, EventArgs e)
        {
            // Kept so the project value can be put back whatever the writer does, including when
            // it throws.
            double kept = meteo.VerlusteDurchSpektrumsAbweichung.Value;
            meteo.VerlusteDurchSpektrumsAbweichung.Value = (double)edtSpektrum.Value;
            try
            {
                // The writer is given the whole model, so the edited value is placed in it just
                // before the call.
                DefaultValuesWriter.SaveMeteoDefaults(meteo);
            }
            finally
            {
                meteo.VerlusteDurchSpektrumsAbweichung.Value = kept;
            }
        }

        private void OnLoadDefault(object sender, EventArgs e)
        {
            double kept = meteo.VerlusteDurchSpektrumsAbweichung.Value;
            try
            {
                // The reader fills the model with the stored defaults. The loaded value is shown
                // at once, and the finally block then restores the project's value, so the default
                // lives only in the spin box.
                Serialization.Serializer.LoadMeteoSimulationsParameter(meteo);
                Show(meteo.VerlusteDurchSpektrumsAbweichung.Value);
            }
            finally
            {
                meteo.VerlusteDurchSpektrumsAbweichung.Value = kept;
            }
        }
    }
}
