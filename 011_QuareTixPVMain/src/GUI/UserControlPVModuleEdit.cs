/*
 * Handles editing a PV module record through a DbPvModuleViewModel. Numeric editors get their
 * limits, masks and types from NumericEditViewModels and are bound to view-model properties.
 * Change handlers push values into the view model, run its calculation commands, and then refresh
 * labels, images, control enablement and the efficiency chart. Part-load state goes from combo
 * jA0TVBsixB to StandardPartLoadOperation, then through Is2DModelPossibleCommand, to the visible
 * panel and the index of p06TcG2UaN. Selection handlers check Focused, so selections set by code,
 * as in InitPartLoadSelection and UpdatePartLoadControls, do not write back into the view model.
 */
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using Infragistics.UltraChart.Shared.Styles;
using Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinTabControl;
using QuareTix.Common;
using System.Drawing;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.GUI
{
    public partial class UserControlPVModuleEdit : UserControl, IDbEditView<DbPvModuleViewModel>
    {
        private void ShowBruttoArea()
        {
            this.xFbWLJrygv.Text = ViewModel.BruttoAreaAsString();
        }

        /// <summary>
        /// Loads the part-load controls from the view model. Index 1 of jA0TVBsixB means standard
        /// operation and index 0 means manual. The model list gets index 1 only when the mode is
        /// standard and a 2D model is possible. For example, standard with Is2DModelPossible false
        /// gives index 0. BjcTDjagjK then shows the chosen model's text.
        /// </summary>
        private void InitPartLoadSelection() { this.p4DjXKK2l8.Checked = this.ViewModel.StandardPartLoadOperation;
            this.jA0TVBsixB.SelectedIndex = this.p4DjXKK2l8.Checked ? 1 : 0;
            // Runs before Is2DModelPossible is read on the next line, so that flag reflects the
            // current module data.
            this.ViewModel.Is2DModelPossibleCommand.Execute(null);
            this.p06TcG2UaN.SelectedIndex = this.p4DjXKK2l8.Checked && this.ViewModel.Is2DModelPossible
                ? 1
                : 0;
            this.BjcTDjagjK.Text = this.p06TcG2UaN.Text; }

        /// <summary>
        /// Clears DataSource before attaching the new BindingSource so the combo drops its previous
        /// list. SelectedValue is set last because it can only match items once ValueMember is
        /// TypeID.
        /// </summary>
        private void BindCellTypes()
        {
            this.UslWJfGbB8.DataSource = null;
            var bindingSource = new BindingSource(ViewModel.AvailableCellTypes, null);
            this.UslWJfGbB8.DataSource = bindingSource;
            this.UslWJfGbB8.DisplayMember = "TypeDescription";
            this.UslWJfGbB8.ValueMember = "TypeID";
            this.UslWJfGbB8.SelectedValue = ViewModel.PV_CellTypeID;
        }

        /// <summary>
        /// Builds a new two-column table from EtaPointsSpline on each call: Value1 goes in the
        /// first column and Value2, after Round(2), in the second. The table is drawn as a red line
        /// chart in LwJjzpxnti.
        /// </summary>
        private void DrawEfficiencyChart()
        {
            var dataTable = new DataTable();
            dataTable.Columns.Add("P/Pnenn", typeof(double));
            dataTable.Columns.Add("eta", typeof(double));
            foreach (var eachPoint in ViewModel.EtaPointsSpline)
            {
                dataTable.Rows.Add(new object[] 
                { 
                    eachPoint.Value1,
                    eachPoint.Value2.Round(2)
                });
            }
            Diagramm newDiag = new Diagramm(dataTable, "Leistung", "Wirkungsgrad", Color.Red);
            newDiag.ChartType = ChartType.LineChart;
            new ChartConfig().SetDiagramm(newDiag, this.LwJjzpxnti);
        }

        /// <summary>
        /// Keeps the placeholder "Txt" when the NumericEditViewModels lookup throws, and shows a
        /// message box naming the field.
        /// </summary>
        private void SetLabelText(UltraLabel label, string fieldName)
        {
            string text = "Txt";
            try
            {
                text = ViewModel.NumericEditViewModels[fieldName].FieldDescriptionWithUnit;
            }
            catch (Exception)
            {
                MessageBox.Show("Die Variable " + fieldName);
            }
            label.Text = text;
        }

        /// <summary>
        /// The local flag is true when the mode is manual or no 2D model is possible. In that case
        /// g4qTynUc2y is shown and the model index is 0. Only standard mode with a possible 2D
        /// model shows SDWTfdREMS and selects index 1.
        /// </summary>
        private void UpdatePartLoadControls()
        {
            var viewStandardPartLoadOperation = (!this.ViewModel.StandardPartLoadOperation || !this.ViewModel.Is2DModelPossible);
            this.g4qTynUc2y.Visible = viewStandardPartLoadOperation;
            this.SDWTfdREMS.Visible = !viewStandardPartLoadOperation;
            // Derives the model index from panel visibility so the displayed model always matches
            // the visible panel. The list is then disabled, so the user cannot pick a model
            // directly.
            this.p06TcG2UaN.SelectedIndex = this.SDWTfdREMS.Visible ? 1 : 0;
            this.p06TcG2UaN.Enabled = false;
            this.BjcTDjagjK.Text = this.p06TcG2UaN.Text;

            // The five part-load editors accept input only in manual mode. In standard mode their
            // values come from CalculateStandardPartLoadOperationCommand.
            var manualOperation = !this.ViewModel.StandardPartLoadOperation;
            this.uPgTXWZIuL.Enabled = manualOperation;
            this.DyFTiDBYU3.Enabled = manualOperation;
            this.xZITeUH62t.Enabled = manualOperation;
            this.IauTadNQVU.Enabled = manualOperation;
            this.Qd4TttOXWx.Enabled = manualOperation;
        }

        /// <summary>
        /// Each checkbox switches between two editors. LZGjdpmyqW checked enables c5Zj1hDaxS, and
        /// unchecked enables d2Vj5PVLLO. GK0jhymqEB checked enables GsrjDnTK9h, and unchecked
        /// enables IPBj3pw1Cf. When IsTemperatureCoefficientLocked returns true, all four editors
        /// are disabled.
        /// </summary>
        private void UpdateTemperatureCoefficientEditors()
        {
            this.c5Zj1hDaxS.Enabled = (LZGjdpmyqW.Checked && !IsTemperatureCoefficientLocked());
            this.d2Vj5PVLLO.Enabled = (!LZGjdpmyqW.Checked && !IsTemperatureCoefficientLocked());
            this.IPBj3pw1Cf.Enabled = (!GK0jhymqEB.Checked && !IsTemperatureCoefficientLocked());
            this.GsrjDnTK9h.Enabled = (GK0jhymqEB.Checked && !IsTemperatureCoefficientLocked());
        }

        /// <summary>
        /// Tag stores the field name. Nullable allows an empty editor, and the field's FieldType
        /// chooses double or integer input.
        /// </summary>
        private void InitNumericEditor(UltraNumericEditor editor, string fieldName)
        {
            try
            {
                editor.Tag = fieldName;
                editor.MinValue = ViewModel.NumericEditViewModels[fieldName].Min;
                editor.MaxValue = ViewModel.NumericEditViewModels[fieldName].Max;
                editor.PromptChar = ' ';
                editor.Nullable = true;
                if (ViewModel.NumericEditViewModels[fieldName].FieldType.Equals(typeof(double)))
                {
                    editor.NumericType = NumericType.Double;
                }
                else
                {
                    editor.NumericType = NumericType.Integer;
                }
                editor.MaskInput = ViewModel.NumericEditViewModels[fieldName].FieldMask;
                // With formatting enabled and OnPropertyChanged, the view-model property updates
                // on every change instead of at validation. A null value displays as an empty
                // string.
                editor.DataBindings.Add(new Binding("Value", ViewModel, fieldName, true, DataSourceUpdateMode.OnPropertyChanged, string.Empty));
                editor.Validating += new CancelEventHandler(NumericEditor_Validating);
                
            }
            catch (Exception e)
            {
                // Any failure, such as a field name missing from NumericEditViewModels, only shows
                // this message. Settings applied before the failure stay on the editor.
                MessageBox.Show("Die Variable '" + editor.Name + "' wird nicht im entsprechenden Viewmodel mit der Variable '" + fieldName +
                    "' bereitgestellt.\nError: " + e.Message);
            }
        }

        /// <summary>
        /// Accepts the value if it converts to float and restores the RHIW9miMHL back color.
        /// Convert.ToSingle turns null into 0, so an empty editor passes.
        /// </summary>
        private void NumericEditor_Validating(object sender, CancelEventArgs e)
        {
            try
            {
                float a = System.Convert.ToSingle((sender as UltraNumericEditor).Value);
                (sender as UltraNumericEditor).Appearance.BackColor = this.RHIW9miMHL;
            }
            catch(Exception)
            {
                // Cancelling keeps focus in the editor until the value converts, and Y8rWe6VCC5
                // marks the editor.
                e.Cancel = true;
                (sender as UltraNumericEditor).Appearance.BackColor = this.Y8rWe6VCC5;
            }
        }

        /// <summary>
        /// Exactly one of the two images is shown active: the parallel variant when
        /// StandardCellConnection is false, and the senkrecht variant when it is true. Thin-film
        /// cell types use the duenn image set. For example, a non-thin-film type with
        /// StandardCellConnection true shows modul_parallel_disabled and modul_senkrecht.
        /// </summary>
        private void UpdateCellConnectionImages()
        {
            this.w8KjI0RmSX.Image = IsThinFilmCellType(ViewModel.PV_CellTypeID)
                ? (!ViewModel.StandardCellConnection
                    ? Images.modul_duenn_parallel
                    : Images.modul_duenn_parallel_disabled)
                : !ViewModel.StandardCellConnection
                    ? Images.modul_parallel
                    : Images.modul_parallel_disabled;
            this.RpFjT2trok.Image = IsThinFilmCellType(ViewModel.PV_CellTypeID)
                ? (ViewModel.StandardCellConnection
                    ? Images.modul_duenn_senkrecht
                    : Images.modul_duenn_senkrecht_disabled)
                : ViewModel.StandardCellConnection
                    ? Images.modul_senkrecht
                    : Images.modul_senkrecht_disabled;
        }

        private void OnlyTransformerInverter_CheckedChanged(object sender, EventArgs e)
        {
            ViewModel.OnlyTransformerInverter = thSWKTVaA2.Checked;
        }

        private void PartLoadOperation_SelectedIndexChanged(object sender, EventArgs e)
        {
            if ((sender as Control).Focused) ApplyPartLoadOperation();
        }

        /// <summary>
        /// Order matters. The flag is set first, then Is2DModelPossible is recomputed, then
        /// standard-mode values are calculated if needed. After that, STC labels, controls and
        /// part-load labels are refreshed, and UpdatePartLoadControls reads the recomputed
        /// Is2DModelPossible.
        /// </summary>
        private void ApplyPartLoadOperation()
        {
            ViewModel.StandardPartLoadOperation = this.jA0TVBsixB.SelectedIndex == 1;
            ViewModel.Is2DModelPossibleCommand.Execute(null);
            if (ViewModel.StandardPartLoadOperation)
            {
                ViewModel.CalculateStandardPartLoadOperationCommand.Execute(null);
            }
            SetStcLabels();
            this.UpdatePartLoadControls();
            SetPartLoadLabels();
        }

        private void CellType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only a user selection writes the TypeID Guid back. The images refresh for any
            // selection change, including the ones caused by BindCellTypes.
            if (this.UslWJfGbB8.Focused)
            {
                ViewModel.PV_CellTypeID = (Guid)UslWJfGbB8.SelectedValue;
            }
            this.UpdateCellConnectionImages();
        }

        private void IscdTProz_CheckedChanged(object sender, EventArgs e)
        {
            this.ViewModel.IsIscdTProz = this.yjcjrQNTk6.Checked;
            this.UpdateTemperatureCoefficientEditors();
        }

        private void UocdTProz_CheckedChanged(object sender, EventArgs e)
        {
            this.ViewModel.IsUocdTProz = this.JF8jLUuv2E.Checked;
            this.UpdateTemperatureCoefficientEditors();
        }

        private void StandardCellConnection_CheckedChanged(object sender, EventArgs e)
        {
            this.ViewModel.StandardCellConnection = this.mL8Wk2KN67.Checked;
            this.UpdateCellConnectionImages();
        }

        private void Dimensions_ValueChanged(object sender, EventArgs e)
        {
            // Runs the area calculation, shows the result, and then runs the efficiency
            // calculation, in that order.
            ViewModel.CalculateBruttoAreaCommand.Execute(null);
            this.ShowBruttoArea();
            ViewModel.CalculateEfficiencyCommand.Execute(null);
        }

        /// <summary>
        /// IscdT and CurrentCoefficient both trigger CalculatedIscdTCommand. UocdT and
        /// VoltageCoefficient both trigger CalculateUodTCommand.
        /// </summary>
        private void IscdT_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                this.ViewModel.IscdT = System.Convert.ToSingle((sender as UltraNumericEditor).Value);
                ViewModel.CalculatedIscdTCommand.Execute(null);
            }
            catch (InvalidCastException)
            {
            }
        }

        private void VoltageCoefficient_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                this.ViewModel.VoltageCoefficient = System.Convert.ToSingle((sender as UltraNumericEditor).Value);
                ViewModel.CalculateUodTCommand.Execute(null);
            }
            catch (InvalidCastException)
            {
            }
        }

        private void CurrentCoefficient_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                this.ViewModel.CurrentCoefficient = System.Convert.ToSingle((sender as UltraNumericEditor).Value);
                ViewModel.CalculatedIscdTCommand.Execute(null);
            }
            catch (InvalidCastException)
            {
            }
        }

        private void Efficiency_ValueChanged(object sender, EventArgs e)
        {
            ViewModel.CalculateEfficiencyCommand.Execute(null);
        }

        private void UocdT_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                this.ViewModel.UocdT = System.Convert.ToSingle((sender as UltraNumericEditor).Value);
                ViewModel.CalculateUodTCommand.Execute(null);
            }
            catch (InvalidCastException)
            {
            }
        }

        private void PartLoadValues_ValueChanged(object sender, EventArgs e)
        {
            // Recalculates the part-load values from the edited inputs before the labels are
            // redrawn.
            ViewModel.CalculatePartLoadValues.Execute(null);
            SetPartLoadLabels();
        }

        private void Framed_CheckedChanged(object sender, EventArgs e)
        {
            // Ignores check changes made by code; only user clicks update Framed.
            if (!(sender as Control).Focused)
                return;

            this.ViewModel.Framed = this.PKXjjWS975.Checked;
        }

        private void TabControl_SelectedTabChanged(object sender, SelectedTabChangedEventArgs e)
        {
            // Entering the TWCWtOl8xq tab re-applies the part-load mode, so that tab always opens
            // with recalculated values and current control states.
            if (this.RfcWObkFuQ.SelectedTab == this.TWCWtOl8xq.Tab)
            {
                ApplyPartLoadOperation();
            }
            this.SetHelpTabID(this.RfcWObkFuQ.SelectedTab);
        }

        private void SetHelpTabID(UltraTab tab)
        {
            // Starts from the ModulkennwerteBasisdaten help ID; a selected tab that matches none
            // of the checks below keeps this default.
            TabID = ProgramConfiguration.HelpIDs.ModulkennwerteBasisdaten;
            if (this.RfcWObkFuQ.SelectedTab == this.PEpWHSnfV3.Tab)
            {
                TabID = ProgramConfiguration.HelpIDs.ModulkennwerteElektrisch;
            }
            if (this.RfcWObkFuQ.SelectedTab == this.d37Wa7Ugjr.Tab)
            {
                TabID = ProgramConfiguration.HelpIDs.ModulkennwerteMechanisch;
            }
            if (this.RfcWObkFuQ.SelectedTab == this.a9FWMT34Sy.Tab)
            {
                TabID = ProgramConfiguration.HelpIDs.ModulkennwerteUISTC;
            }
            if (this.RfcWObkFuQ.SelectedTab == this.TWCWtOl8xq.Tab)
            {
                TabID = ProgramConfiguration.HelpIDs.ModulkennwerteUITeillast;
            }
            if (this.RfcWObkFuQ.SelectedTab == this.qnMWPWXbqZ.Tab)
            {
                TabID = ProgramConfiguration.HelpIDs.ModulkennwerteWeiteres;
            }
        }

        private void PartLoadModel_SelectedIndexChanged(object sender, EventArgs e)
        {

            if ((sender as Control).Focused)
            {
                ApplyPartLoadOperation();
            }
        }

        private void EfficiencyInput_ValueChanged(object sender, EventArgs e)
        {
            this.ViewModel.CalculateEfficiencyCommand.Execute(null);
        }

        private void PowerInput_ValueChanged(object sender, EventArgs e)
        {
            ViewModel.CalculateEfficiencyCommand.Execute(null);
        }
    }
}
