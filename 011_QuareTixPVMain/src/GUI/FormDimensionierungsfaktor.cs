/*
 * Asks for a desired generator power and turns it into a module count. The field starts at the
 * area's stored power, clamped into 0 to the maximum. OK converts the entry with
 * ModuleCountForPower, using the module's rated power and the presenter's maximum module count.
 * Only for a count above 0 does it store power and count in the area, refresh the view and close
 * with OK. Cancel leaves the area unchanged.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Module count of a module area from a desired generator power (PV field page): the power is
    /// kept in the area, the count is power / module power, between 1 and the page's maximum.
    /// </summary>
    public class FormDimensionierungsfaktor : Form
    {
        private readonly IPvFieldView view;
        private readonly PvFieldPresenter presenter;
        private readonly ModuleArea area;
        private readonly NumericUpDown edtLeistung;

        public FormDimensionierungsfaktor(IPvFieldView view, PvFieldPresenter presenter, ModuleArea area)
        {
            this.view = view;
            this.presenter = presenter;
            this.area = area;
            StartPosition = FormStartPosition.CenterParent;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MinimizeBox = MaximizeBox = false;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;

            // The stored power, whose caption and unit text also label the input row.
            var value = area.GewuenschteGeneratorleistung;
            // The upper limit is the presenter's generator maximum but at least 1, so a positive
            // entry stays possible when that maximum is 0 or less.
            edtLeistung = new NumericUpDown
            {
                DecimalPlaces = 2,
                Minimum = 0,
                Maximum = Math.Max(1, presenter.GeneratorMaximum()),
                Width = 100
            };
            // The stored value is clamped into the field's range, since NumericUpDown throws for
            // values outside Minimum to Maximum. For example, 250 with a maximum of 200 shows 200.
            edtLeistung.Value = Math.Max(edtLeistung.Minimum, Math.Min(edtLeistung.Maximum, (decimal)value.Value));

            var table = new TableLayoutPanel { ColumnCount = 3, AutoSize = true, Dock = DockStyle.Fill, Padding = new Padding(8) };
            table.Controls.Add(new Label { Text = value.Caption, AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            table.Controls.Add(edtLeistung, 1, 0);
            table.Controls.Add(new Label { Text = value.UnitText, AutoSize = true, Anchor = AnchorStyles.Left }, 2, 0);

            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, AutoSize = true, Dock = DockStyle.Bottom };
            var btnCancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, AutoSize = true };
            // OK has no DialogResult of its own. OnOk sets it only after a valid count, so an
            // entry that yields 0 keeps the dialog open.
            var btnOk = new Button { Text = Resources.RS_Ok, AutoSize = true };
            btnOk.Click += OnOk;
            var btnHelp = new Button { Text = Resources.RS_Hilfe, AutoSize = true };
            btnHelp.Click += (s, e) => new ConfigController().ShowHelp(HelpIDs.GewuenschteGeneratorleistung);
            buttons.Controls.AddRange(new Control[] { btnCancel, btnOk, btnHelp });
            AcceptButton = btnOk;
            CancelButton = btnCancel;
            Controls.Add(table);
            Controls.Add(buttons);
            GuiConfig.Instance.ConfigureControls(this);
        }

        /// <summary>
        /// The module count for a power in kWp: at least 1, at most maxCount; 0 when the module has
        /// no power.
        /// </summary>
        public static int ModuleCountForPower(double powerKw, double modulePowerKw, int maxCount)
        {
            if (modulePowerKw <= 0)
            {
                return 0;
            }
            // Rounds to the nearest whole module, with halves away from zero, then clamps to 1 to
            // maxCount. 3.75 kWp with 0.5 kWp modules gives 7.5, which becomes 8. 0 kWp still
            // gives 1.
            int count = (int)Math.Round(powerKw / modulePowerKw, MidpointRounding.AwayFromZero);
            return Math.Max(1, Math.Min(maxCount, count));
        }

        private void OnOk(object sender, EventArgs e)
        {
            // NennleistungInKw gives the module power in kW, matching the unit of the entered
            // power.
            int count = ModuleCountForPower((double)edtLeistung.Value, area.Modul.NennleistungInKw(), presenter.MaxAnzahlModule);
            if (count == 0)
            {
                return;
            }
            // The desired power is stored as entered, not as the count times the module power.
            area.GewuenschteGeneratorleistung.Value = (double)edtLeistung.Value;
            area.ModulanzahlDirekteEingabe.Value = count;
            // The view is refreshed before the dialog closes, so the page shows the new module
            // count and information text.
            view.RefreshData();
            view.SetInformationText();
            DialogResult = DialogResult.OK;
            Close();
        }
    }
}
