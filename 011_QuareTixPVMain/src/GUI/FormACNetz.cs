namespace QuareTix.PV.Main.GUI
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;
    using QuareTix.Common;
    using QuareTix.Common.Forms;
    using QuareTix.PV.Main.Netz;
    using QuareTix.PV.Main.ProgramConfiguration;
    using Infragistics.Win.UltraWinEditors;

    /// <summary>
    /// Settings form for the AC network with line losses.
    /// </summary>
    public partial class FormACNetz : Form
    {
        /// <summary>
        /// Voltages in the AC network
        /// </summary>
        private Dictionary<int, double> voltageItems;

        /// <summary>
        /// Initializes a new instance of the <see cref="FormACNetz"/> class.
        /// </summary>
        public FormACNetz()
        {
            this.InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);

            // The line loss can only be edited when the system has no cable data.
            this.SetCableEdit(!ModelClass.Instance.SystemData.HasCable);
            this.SetEinspeiseAbregelung();
            this.UpdateCO2(ModelClass.Instance.SystemData.OffGrid);

            this.checkBoxAbregelung.Text = Properties.Resources.RS_EinspeiseAbregelung;

            // The values are loaded last, after the visibility of the optional controls has been
            // decided.
            this.SetData(ModelClass.Instance.ACNetz);
        }

        /// <summary>
        /// Update the voltage selection combo.
        /// </summary>
        private void UpdateVoltages()
        {
            // The index is read before Clear, because Clear drops the current selection.
            int localIndex = this.cmbFrequency.SelectedIndex;
            this.cmbFrequency.Items.Clear();

            foreach (KeyValuePair<int, double> item in this.voltageItems)
            {
                this.cmbFrequency.Items.Add(item.Value + "V");
            }

            // Clearing the items resets the selection, so the index captured before the clear is
            // restored only if it still fits the rebuilt list; otherwise the selection is left
            // empty (-1).
            this.cmbFrequency.SelectedIndex = localIndex < this.cmbFrequency.Items.Count ? localIndex : -1;
        }

        /// <summary>
        /// The help event handler.
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The event args.
        /// </param>
        private void FormACNetz_HelpRequested(object sender, HelpEventArgs e)
        {
            this.ShowHelp();
        }

        /// <summary>
        /// Control format
        /// </summary>
        /// <param name="acNetz">AC network model</param>
        private void SetData(ACNetzModel acNetz)
        {
            double nominalVoltage;

            // Each key must equal the position of its value in cmbFrequency, because
            // UpdateVoltages adds the values in enumeration order and SetACNetz maps the selected
            // index back through this dictionary. The list is 120 V at index 0, 230 V at index 1,
            // and the model voltage at index 2 only if it is not one of those two.
            this.voltageItems = new Dictionary<int, double>
            {
                { 0, 120.0 },
                { 1, 230.0 }
            };
            nominalVoltage = acNetz.NetzSpannung.Value;
            // This is an exact double comparison. A stored value such as 230.0000001 counts as a
            // third, separate entry.
            if (nominalVoltage != 230.0 && nominalVoltage != 120.0)
            {
                this.voltageItems.Add(2, nominalVoltage);
            }

            // This overrides the designer maximum of 100, so the loss can be at most 99 %. The
            // model fraction is scaled to a percentage for display, e.g. 0.015 is shown as 1.5.
            this.ultraNumericEditorV.MaxValue = 99;
            this.ultraNumericEditorV.Value = acNetz.Gesamtverlust.Value * 100.0;

            // Number of phases
            this.cmbPhases.Items.Clear();
            this.cmbPhases.Items.Add(acNetz.TextPhasen(1));
            this.cmbPhases.Items.Add(acNetz.TextPhasen(2));
            this.cmbPhases.Items.Add(acNetz.TextPhasen(3));
            // The phase count 1..3 maps to index 0..2. Changing the index raises
            // SelectedIndexChanged, which rebuilds the voltage list.
            this.cmbPhases.SelectedIndex = acNetz.AnzahlPhasen.Value - 1;

            // Allowed voltage
            this.UpdateVoltages();
            // The values in the dictionary are distinct, so at most one entry matches and sets the
            // selection.
            foreach (KeyValuePair<int, double> item in this.voltageItems.Where(x => x.Value == acNetz.NetzSpannung.Value))
            {
                this.cmbFrequency.SelectedIndex = item.Key;
            }

            // Shift factor
            this.ultraNumericMeasureSV.MinValue = acNetz.Verschiebefaktor.Min.ToDouble();
            this.ultraNumericMeasureSV.MaxValue = acNetz.Verschiebefaktor.Max.ToDouble();

            // CO2
            this.ultraNumericCO2.MinValue = acNetz.CO2kWh.Min.ToDouble();
            this.ultraNumericCO2.MaxValue = acNetz.CO2kWh.Max.ToDouble();
            this.ultraNumericCO2.Value = acNetz.CO2kWh.Value;
            this.lblCO2.Text = acNetz.CO2kWh.Caption;

            this.ultraNumericAbregelung.MinValue = acNetz.ProzentualeAbregelung.MinGui.ToDouble();
            this.ultraNumericAbregelung.MaxValue = acNetz.ProzentualeAbregelung.MaxGui.ToDouble();

            // Values
            this.ultraNumericMeasureSV.Value = acNetz.Verschiebefaktor.Value;
            // Setting Checked raises CheckedChanged when the state changes, which enables or
            // disables the limit editor to match.
            this.checkBoxAbregelung.Checked = acNetz.IstProzentualeAbregelung;
            this.ultraNumericAbregelung.Value = acNetz.ProzentualeAbregelung.ValueGui;
        }

        /// <summary>
        /// Transfer of data to a network model
        /// </summary>
        /// <param name="acNetz">AC network model</param>
        private void SetACNetz(ACNetzModel acNetz)
        {
            double dblVoltage;

            acNetz.AnzahlPhasen.Value = this.cmbPhases.SelectedIndex + 1;
            // If no voltage is selected (index -1) or the index has no entry, TryGetValue fails
            // and a voltage of 0 is written to the model.
            this.voltageItems.TryGetValue(this.cmbFrequency.SelectedIndex, out dblVoltage);
            acNetz.NetzSpannung.Value = dblVoltage;
            // The editor shows a percentage while the model stores a fraction, e.g. 1.5 % gives
            // 0.015. The result is rounded to 5 decimals.
            acNetz.Gesamtverlust.Value = Math.Round(this.ultraNumericEditorV.Value.ToFloat() / 100.0, 5);
            acNetz.Verschiebefaktor.Value = Convert.ToDouble(this.ultraNumericMeasureSV.Value);
            acNetz.CO2kWh.Value = Convert.ToDouble(this.ultraNumericCO2.Value);

            acNetz.ProzentualeAbregelung.ValueGui = Convert.ToDouble(this.ultraNumericAbregelung.Value);
            acNetz.IstProzentualeAbregelung = this.checkBoxAbregelung.Checked;
        }

        /// <summary>
        /// Set the visibility whether we use cables.
        /// </summary>
        /// <param name="value">if set to <c>true</c> line loss can be changed.</param>
        private void SetCableEdit(bool value)
        {
            this.ultraNumericEditorV.Visible = value;
            this.labelLossesCaption.Visible = value;
            this.labelPercent.Visible = value;
        }

        /// <summary>
        /// Set the visibility of Einspeise Abregelung
        /// </summary>
        private void SetEinspeiseAbregelung()
        {
            bool visible = FeatureSettings.Inst.WithEinspeiseAbregelung;

            this.checkBoxAbregelung.Visible = visible;
            this.ultraNumericAbregelung.Visible = visible;
            this.lblPAbregelung.Visible = visible;
        }

        /// <summary>
        /// Hides the CO2 controls for off grid systems
        /// </summary>
        /// <param name="isOffGrid">if set to <c>true</c> the system is off grid.</param>
        private void UpdateCO2(bool isOffGrid)
        {
            this.lblCO2.Visible = !isOffGrid;
            this.labelCO2.Visible = !isOffGrid;
            this.ultraNumericCO2.Visible = !isOffGrid;
        }

        /// <summary>
        /// Show help
        /// </summary>
        private void ShowHelp()
        {
            var controller = new ConfigController();
            controller.ShowHelp(HelpIDs.FormACNetz);
        }

        /// <summary>
        /// Btn Ok click event
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void btnOk_Click(object sender, EventArgs e)
        {
            // Only OK writes the control values into the shared model. Cancel closes the dialog
            // without changing it.
            this.SetACNetz(ModelClass.Instance.ACNetz);
        }

        /// <summary>
        /// Btn help click event
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void btnHelp_Click(object sender, EventArgs e)
        {
            this.ShowHelp();
        }

        /// <summary>
        /// btnDefault click event
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void btnDefault_Click(object sender, EventArgs e)
        {
            // The standard values go into a new model and only refill the controls. The shared
            // model stays unchanged until OK is pressed.
            var model = new ACNetzModel();
            ModelClass.Instance.SetStandardParam(model);
            this.SetData(model);
        }

        /// <summary>
        /// btnCalc click event
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The e.
        /// </param>
        private void btnCalc_Click(object sender, EventArgs e)
        {
            // The current control values are put into a temporary model so they can be stored as
            // the user's defaults without committing them to the shared model.
            var model = new ACNetzModel();
            this.SetACNetz(model);
            ModelClass.Instance.ReCalcNetz(model);
        }

        /// <summary>
        /// Object is called when the number is changed
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The event args.
        /// </param>
        private void cmbPhases_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.UpdateVoltages();
        }

        /// <summary>
        /// Object is called when the state is changed
        /// </summary>
        /// <param name="sender">
        /// The sender.
        /// </param>
        /// <param name="e">
        /// The event args.
        /// </param>
        private void checkBoxAbregelung_CheckedChanged(object sender, EventArgs e)
        {
            this.ultraNumericAbregelung.Enabled = this.checkBoxAbregelung.Checked;
        }
    }
}
