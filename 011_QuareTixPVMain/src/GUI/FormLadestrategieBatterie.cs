/*
 * Edits the charging-strategy settings of a BatterySystemModel in a dialog. The constructor fills
 * the editors from the model through LoadModel, and OK writes every editor back into that same
 * model through SyncModel, while Cancel only closes. Both default buttons build a fresh model, let
 * BatterySystemController fill it, and reload the editors without touching the stored model.
 * Exit-edit handlers keep the SoC thresholds ordered as min ≤ boost start ≤ boost end ≤ float
 * start ≤ full end ≤ equal end by reverting an out-of-order entry. Value-change handlers copy
 * three of those thresholds into read-only labels.
 */
using System;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.UltraWinEditors;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    public partial class FormLadestrategieBatterie :  Form
    {
        /// <summary>
        /// Holds the model given to the constructor. OK writes the edits into it, and every
        /// validation handler takes its fallback values from it.
        /// </summary>
        BatterySystemModel ModelCopy;

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
public FormLadestrategieBatterie(BatterySystemModel model)
        {
            // Must run first, because the configuration call and LoadModel below both use the
            // controls it creates.
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);
            ModelCopy = model;
            this.Text = Resources.RS_Ladestrategie;
            labelHeaderStart.Text = Resources.RS_MinStart + ":";
            labelHeaderEnd.Text = Resources.RS_Ende + ":";
            labelHeaderDuration.Text = Resources.RS_Dauer + ":";
            labelHeaderCycle.Text = Resources.RS_Zyklus + ":";

            LoadModel(model);
        }
        #region LoadModel
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void LoadModel(BatterySystemModel model)
        {
            // SoC fields go through ValueGui into the double editors limited to 0–100, and
            // durations and cycles go through Value into the integer editors.
            numSocMin.Value = model.SocMin.ValueGui;
            numSocBoostStart.Value = model.SocBoostStart.ValueGui;
            numSocBoostEnd.Value = model.SocBoostEnd.ValueGui;
            numBoostDuration.Value = model.BoostDuration.Value;
            numSocFloatStart.Value = model.SocFloatStart.ValueGui;
            numSocFullEnd.Value = model.SocFullEnd.ValueGui;
            numDurationFull.Value = model.DurationFull.Value;
            numCycleFull.Value = model.CycleFull.Value;
            numSocEqualEnd.Value = model.SocEqualEnd.ValueGui;
            numDurationEqualisation.Value = model.DurationEqualisation.Value;
            numCycleEqualisation.Value = model.CycleEqualisation.Value;

            // Called explicitly in case an editor already held the loaded value and so raised no
            // ValueChanged to refresh its label.
            UpdateSocLimit();
        }
        #endregion
        #region Model Synchronisation beim Schliessen bzw. OK
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void SyncModel(BatterySystemModel model)
        {
            // Every field is written, so the model receives the whole editor state at once, in the
            // same order LoadModel reads it.
            model.SocMin.ValueGui = numSocMin.Value.ToDouble();
            model.SocBoostStart.ValueGui = numSocBoostStart.Value.ToDouble();
            model.SocBoostEnd.ValueGui = numSocBoostEnd.Value.ToDouble();
            model.BoostDuration.Value = numBoostDuration.Value.ToInt();
            model.SocFloatStart.ValueGui = numSocFloatStart.Value.ToDouble();
            model.SocFullEnd.ValueGui = numSocFullEnd.Value.ToDouble();
            model.DurationFull.Value = numDurationFull.Value.ToInt();
            model.CycleFull.Value = numCycleFull.Value.ToInt();
            model.SocEqualEnd.ValueGui = numSocEqualEnd.Value.ToDouble();
            model.DurationEqualisation.Value = numDurationEqualisation.Value.ToInt();
            model.CycleEqualisation.Value = numCycleEqualisation.Value.ToInt();
        }
        #endregion
        #region Hilfe
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void FormLadestrategieBatterie_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHelp();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void ShowHelp()
        {
            // A new controller is created per request and asked for the help page of this dialog.
            ConfigController configController = new ConfigController();
            configController.ShowHelp(HelpIDs.BatterieLadestrategie);            
        }
        #endregion
        #region Buttons
        #region OK
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void buttonOk_Click(object sender, EventArgs e)
        {
            // Syncing before Close lets the caller read the edits from its model, and the designer
            // sets DialogResult.OK on this button.
            SyncModel(ModelCopy);
            this.Close();
        }
        #endregion
        #region Hilfe
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void buttonHelp_Click(object sender, EventArgs e)
        {
            ShowHelp();
        }
        #endregion
        #region Cancel
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void buttonCancel_Click(object sender, EventArgs e)
        {
            // Abort the edit.
            this.Close();
        }
        #endregion
        #region Defaults
        /// <summary>
        /// Closing here leaves ModelCopy exactly as loaded, so edits made in the editors are
        /// dropped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void buttonDefaults_Click(object sender, EventArgs e)
        {
            // The current entries are copied into a fresh model first, so UpdateConfigByChemistry
            // starts from what is on screen. ModelCopy stays untouched until OK.
            BatterySystemModel model = new BatterySystemModel();
            SyncModel(model);
            BatterySystemController.UpdateConfigByChemistry(model);
            LoadModel(model);
            
        }
        #endregion
        #region Ladungsmanagement-Defaults
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void buttonSystemDefaults_Click(object sender, EventArgs e)
        {
            // Unlike the other defaults button, this one starts from a bare new model and ignores
            // the current entries.
            BatterySystemModel model = new BatterySystemModel();
            BatterySystemController.UpdateConfigBySystems(model);
            LoadModel(model);
        }
        #endregion
        #endregion
        #region Update SocLimit Anzeige
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void UpdateSocLimit()
        {
            // The Value objects are shown with ToString, so the labels use whatever formatting
            // that object produces.
            labelSocBoostStartValue.Text = numSocBoostStart.Value.ToString();
            labelSocBoostEndValue.Text = numSocBoostEnd.Value.ToString();
            labelSocFullEndValue.Text = numSocFullEnd.Value.ToString();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocBoostStart_ValueChanged(object sender, EventArgs e)
        {
            UpdateSocLimit();
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocBoostEnd_ValueChanged(object sender, EventArgs e)
        {
            UpdateSocLimit();
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocFullEnd_ValueChanged(object sender, EventArgs e)
        {
            UpdateSocLimit();
        }
        #endregion
        #region Soc Validierung 
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocEqualEnd_AfterExitEditMode(object sender, EventArgs e)
        {
            // Equal end may not drop below full end. With full end 97, entering 95 reverts to the
            // stored model value. After a defaults button, that stored value is the original one,
            // not the one just shown.
            if(numSocEqualEnd.Value.ToDouble() < numSocFullEnd.Value.ToDouble())
            {
                numSocEqualEnd.Value = ModelCopy.SocEqualEnd.ValueGui;
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocFullEnd_AfterExitEditMode(object sender, EventArgs e)
        {
            // Full end must lie between float start and equal end. The reverted value is not
            // checked again against the current neighbours.
            if (numSocFullEnd.Value.ToDouble() > numSocEqualEnd.Value.ToDouble() || numSocFullEnd.Value.ToDouble() < numSocFloatStart.Value.ToDouble() )
            {
                numSocFullEnd.Value = ModelCopy.SocFullEnd.ValueGui;
            }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocFloatStart_AfterExitEditMode(object sender, EventArgs e)
        {
            // Float start must lie between boost end and full end. With 90 and 97, entering 98
            // reverts and entering 93 is kept.
            if (numSocFloatStart.Value.ToDouble() > numSocFullEnd.Value.ToDouble() || numSocFloatStart.Value.ToDouble() < numSocBoostEnd.Value.ToDouble())
            {
                numSocFloatStart.Value = ModelCopy.SocFloatStart.ValueGui;
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocBoostEnd_AfterExitEditMode(object sender, EventArgs e)
        {
            // Boost end must lie between boost start and float start. With designer values 80 and
            // 96, entering 98 reverts while 95 is kept.
            if (numSocBoostEnd.Value.ToDouble() > numSocFloatStart.Value.ToDouble() || numSocBoostEnd.Value.ToDouble() < numSocBoostStart.Value.ToDouble())
            {
                numSocBoostEnd.Value = ModelCopy.SocBoostEnd.ValueGui;
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocBoostStart_AfterExitEditMode(object sender, EventArgs e)
        {
            // Boost start must lie between min and boost end.
            if (numSocBoostStart.Value.ToDouble() > numSocBoostEnd.Value.ToDouble() || numSocBoostStart.Value.ToDouble() < numSocMin.Value.ToDouble())
            {
                numSocBoostStart.Value = ModelCopy.SocBoostStart.ValueGui;
            }
        }
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
private void numSocMin_AfterExitEditMode(object sender, EventArgs e)
        {
            // Min has only an upper bound here, and the editor's MinValue of 0 supplies the lower
            // bound.
            if (numSocMin.Value.ToDouble() > numSocBoostStart.Value.ToDouble())
            {
                numSocMin.Value = ModelCopy.SocMin.ValueGui;
            }
        }
        #endregion
    }
}
