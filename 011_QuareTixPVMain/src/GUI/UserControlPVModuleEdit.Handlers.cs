/*
 * Wires the module editor's controls to its view model. A tab change stores the tab's help id in
 * TabID. The Bind helper ties numeric editors to view model fields with fixed ranges. Radio
 * buttons and check boxes decide which editors are enabled, and UpdateOptionEditors is the single
 * place that derives those enabled states from the controls; the option controls' click and change
 * handlers call it again. Leaving a coefficient or rating editor runs a view model command that
 * recalculates the values that depend on it.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using QuareTix.Common;
using QuareTix.PV.Main.ProgramConfiguration;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// The handlers and set-up methods that InitializeComponent (.4.Designer.cs) and the
    /// constructor (.Designer.cs) call: the coefficient and part-load editors are bound to the
    /// view model, each option pair enables its own editor.
    /// </summary>
    public partial class UserControlPVModuleEdit
    {
        /// <summary>
        /// One help id per tab, in tab order.
        /// </summary>
        private static readonly string[] TabHelpIds =
        {
            HelpIDs.ModulkennwerteBasisdaten, HelpIDs.ModulkennwerteElektrisch, HelpIDs.ModulkennwerteMechanisch,
            HelpIDs.ModulkennwerteUISTC, HelpIDs.ModulkennwerteUITeillast, HelpIDs.ModulkennwerteWeiteres
        };

        private void SelectedTab_changed(UltraTab tab)
        {
            // IndexOf gives -1 for a tab that is not in the control. The clamp below turns that
            // into 0, and an index of 7 with six ids into 5.
            int index = tab == null ? 0 : ultraTabControl1.Tabs.IndexOf(tab);
            TabID = TabHelpIds[Math.Max(0, Math.Min(index, TabHelpIds.Length - 1))];
        }

        private void ultraTabControl1_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
        {
            SelectedTab_changed(e.Tab);
        }

        /// <summary>Temperature coefficients of Isc, Uoc and Pmax (percent or absolute).</summary>
        private void SetMaxValueEin()
        {
            // The coefficients get a range of -10 to 10, and the absolute dT values -1000 to 1000.
            Bind(firstOptionEditor1, ViewModel.FieldName(x => x.CurrentCoefficient), -10, 10);
            Bind(firstOptionEditor2, ViewModel.FieldName(x => x.IscdT), -1000, 1000);
            Bind(secondOptionEditor1, ViewModel.FieldName(x => x.VoltageCoefficient), -10, 10);
            Bind(secondOptionEditor2, ViewModel.FieldName(x => x.UocdT), -1000, 1000);
            Bind(temperatureCoeffPmaxEditor, ViewModel.FieldName(x => x.OutputpowerCoefficient), -10, 10);
            // Both buttons of each pair are set from one flag, so exactly one is checked. A true
            // flag checks button 1, which UpdateOptionEditors turns into editor 1 being enabled.
            firstOptionRadioButton1.Checked = ViewModel.IsIscdTProz;
            firstOptionRadioButton2.Checked = !ViewModel.IsIscdTProz;
            secondOptionRadioButton1.Checked = ViewModel.IsUocdTProz;
            secondOptionRadioButton2.Checked = !ViewModel.IsUocdTProz;
        }

        /// <summary>
        /// Efficiency, incidence angle modifier and the part-load values; the 2D check runs first
        /// so that the part-load state is current before it is shown and saved.
        /// </summary>
        private void SetMaxValueAus()
        {
            Bind(sTCEfficiencyEditor, ViewModel.FieldName(x => x.ModuleEfficiency), 0, 100);
            Bind(dampRadIamEditor, ViewModel.FieldName(x => x.IAM), 0, 100);
            Bind(ratingValuesEditor1, ViewModel.FieldName(x => x.RedEff200), -100, 100);
            // Runs before the check box is set, so the box shows StandardPartLoadOperation as it
            // stands after the check.
            ViewModel.Is2DModelPossibleCommand.Execute(null);
            // Setting Checked from code raises CheckedChanged, but that handler stops early unless
            // the box has focus, so here it only refreshes the enabled states.
            ratingCheckBox.Checked = ViewModel.StandardPartLoadOperation;
        }

        /// <summary>Enables the editors by the option chosen and the read-only state.</summary>
        private void SetMaxValuePos()
        {
            UpdateOptionEditors();
            // ReadOnly is only switched on here, never off.
            if (ViewModel.ReadOnly)
            {
                ReadOnly = true;
            }
        }

        private void Bind(UltraNumericEditor editor, string fieldName, double min, double max)
        {
            // Nullable lets the user clear the editor; the binding below formats with an empty
            // null value and writes each change to the model as soon as the property changes.
            editor.NumericType = Infragistics.Win.UltraWinEditors.NumericType.Double;
            editor.MinValue = min;
            editor.MaxValue = max;
            editor.Nullable = true;
            // Clearing first lets the set-up run more than once; a second binding on Value would
            // throw.
            editor.DataBindings.Clear();
            editor.DataBindings.Add(new Binding("Value", ViewModel, fieldName, true, DataSourceUpdateMode.OnPropertyChanged, string.Empty));
        }

        private void UpdateOptionEditors()
        {
            // Every enabled state is read from the controls, not the model, so this must run after
            // a check state changes. The rating details panel stays disabled while standard
            // part-load is checked.
            firstOptionEditor1.Enabled = firstOptionRadioButton1.Checked;
            firstOptionEditor2.Enabled = firstOptionRadioButton2.Checked;
            secondOptionEditor1.Enabled = secondOptionRadioButton1.Checked;
            secondOptionEditor2.Enabled = secondOptionRadioButton2.Checked;
            normOperatingCellTemperatureEditor.Enabled = operatingCellTempApplyCheckBox.Checked;
            lossesAtTemperatureCoeffPmaxEditor.Enabled = lossesTemperatureCoefficientRadioButton.Checked;
            temperatureCoeffPmaxLinearEditor.Enabled = temperatureCoeffPmaxLinearCheckBox.Checked;
            ratingDetailsPanel.Enabled = !ratingCheckBox.Checked;
        }

        private void firstOptionRadioButtons_Click(object sender, EventArgs e)
        {
            // Button 1 checked writes true to the model, and button 2 checked writes false.
            ViewModel.IsIscdTProz = firstOptionRadioButton1.Checked;
            UpdateOptionEditors();
        }

        private void secondOptionRadioButtons_Click(object sender, EventArgs e)
        {
            ViewModel.IsUocdTProz = secondOptionRadioButton1.Checked;
            UpdateOptionEditors();
        }

        /// <summary>
        /// Leaving either editor of the Isc pair runs the same recalculation command.
        /// </summary>
        private void firstOptionEditor1_Leave(object sender, EventArgs e)
        {
            ViewModel.CalculatedIscdTCommand.Execute(null);
        }

        private void firstOptionEditor2_Leave(object sender, EventArgs e)
        {
            ViewModel.CalculatedIscdTCommand.Execute(null);
        }

        /// <summary>
        /// Leaving either editor of the Uoc pair runs the same recalculation command.
        /// </summary>
        private void secondOptionEditor1_Leave(object sender, EventArgs e)
        {
            ViewModel.CalculateUodTCommand.Execute(null);
        }

        private void secondOptionEditor2_Leave(object sender, EventArgs e)
        {
            ViewModel.CalculateUodTCommand.Execute(null);
        }

        private void operatingCellTempApplyCheckBox_Click(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        private void operatingCellTemperatureRadioButtons_Click(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        private void operatingCellTemperatureComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        private void temperatureCoeffPmaxLinearCheckBox_Click(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        private void temperatureCoeffEditor_Leave(object sender, EventArgs e)
        {
            ReadBindingValues((Control)sender);
        }

        private void editWithSeriesCheckMax(object sender, EventArgs e)
        {
            ViewModel.CalculateEfficiencyCommand.Execute(null);
        }

        private void module2CellsFactorEditor_ValueChanged(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        private void generalCoefficientDegradationEditor_ValueChanged(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        /// <summary>
        /// Switches standard part-load operation like the part-load tab of the database editor:
        /// the 2D check first, then the standard values.
        /// </summary>
        private void ratingCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            UpdateOptionEditors();
            // Setting Checked from code, as in SetMaxValueAus, raises this event too. Only a
            // change on the focused box, meaning one made by the user, is written to the model.
            if (ViewModel == null || !ratingCheckBox.Focused)
            {
                return;
            }
            ViewModel.StandardPartLoadOperation = ratingCheckBox.Checked;
            // The 2D check runs after the new flag is stored, and the flag is then read from the
            // model again, not from the box, before the standard values are calculated.
            ViewModel.Is2DModelPossibleCommand.Execute(null);
            if (ViewModel.StandardPartLoadOperation)
            {
                ViewModel.CalculateStandardPartLoadOperationCommand.Execute(null);
            }
        }

        private void ratingTypeComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            UpdateOptionEditors();
        }

        private void ratingValuesEditor_Leave(object sender, EventArgs e)
        {
            // Recalculates the part-load values when the user leaves a rating value editor.
            ViewModel.CalculatePartLoadValues.Execute(null);
        }
    }
}
