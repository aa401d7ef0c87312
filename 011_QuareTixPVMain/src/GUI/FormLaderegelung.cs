/*
 * Shows one cluster's battery charge-control settings in a dialog and writes them back only when
 * OK is pressed. The constructor fills the editors from the cluster given by index, and the
 * checkbox handlers switch between typed values and computed or standard ones, enabling or
 * disabling the matching controls. SaveChanges is the single path from editors to a model: OK
 * targets the cluster in ModelClass.Instance, while Save Defaults targets a fresh ClusterModel
 * that stores battery-model parameters. Restore Defaults and the standard-values checkbox load a
 * fresh ClusterModel into the editors without touching the selected cluster.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.Common.Forms;
using Infragistics.Win.UltraWinEditors;
using QuareTix.Common;

namespace QuareTix.PV.Main.GUI
{
    public partial class FormLaderegelung : System.Windows.Forms.Form
    {
        /// <summary>
        /// Index into ModelClass.Instance.Clusterkonfiguration.Clusters, set by the constructor;
        /// OK, the charge-max checkbox and the percent editor all read that cluster through it.
        /// </summary>
        private int clusterIndex = -1;
        /// <summary>
        /// True only while GetDataFromModel fills the controls, so
        /// checkBoxCalculateChargeMax_CheckedChanged ignores the Checked changes it makes.
        /// </summary>
        private bool m_IsLoading = false;
        /// <summary>
        /// Written and read only in numericChargeMaxPercent_ValueChanged.
        /// </summary>
        private double m_BatteryCapacityAh = 0;

        /// <summary>
        /// Binds and fills from data.Clusters[selectedCluster], so selectedCluster must be a valid
        /// index there.
        /// </summary>
        public FormLaderegelung(ClusterkonfigurationModel data, int selectedCluster)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            QuareTix.Common.Forms.GuiConfig.Instance.ConfigureControls(this);

            this.tableLayoutPanelMain.BackColor = ProgramConfiguration.ColorsPV.Instance.BackGround;
            this.tableLayoutPanelParameters.BackColor = ProgramConfiguration.ColorsPV.Instance.BackGround;

            this.clusterIndex = selectedCluster;
            // GetDataFromModel runs after the bindings are added, so the values it sets, including
            // charge times in minutes, are what the editors start with.
            InitializeBindings(data.Clusters[selectedCluster]);
            this.GetDataFromModel(data.Clusters[selectedCluster]);
            InitializeOsgChargeControlGUI(data.Clusters[selectedCluster]);
        }

        private void InitializeOsgChargeControlGUI(ClusterModel cluster)
        {
            // The checkbox text is its designer text plus the total current of all inverters; for
            // example, 50 A per inverter and 3 inverters give 150.
            checkBoxCalculateChargeMax.Text = string.Format(Properties.Resources.class_LaderegelungConfig__LadestromFuerAlleWR_2, checkBoxCalculateChargeMax.Text, cluster.BattWechselrichter.Parameter.Batt_MaxCurrent * cluster.AnzahlWR.Value);
            // The battery type and construction come from the battery database parameters of the
            // cluster.
            labelBatteryModel.Text = string.Format(Properties.Resources.RS_Batteriemodelle2, Properties.Resources.RS_Batteriemodelle, cluster.Batterie.BatterieDBParameter.Batterietyp, cluster.Batterie.BatterieDBParameter.Construction);
        }

        /// <summary>
        /// Called with the negation of UseStandardLoadValues: typed charge voltages, times and
        /// cycles are editable only when standard values are off.
        /// </summary>
        private void SetLoadControlsState(bool flag)
        {
            numericFloatVoltage.Enabled = flag;
            numericChargeVoltage1.Enabled = flag;
            numericChargeVoltage2.Enabled = flag;
            numericChargeVoltage3.Enabled = flag;
            numericChargeTime1.Enabled = flag;
            numericChargeTime2.Enabled = flag;
            numericChargeTime3.Enabled = flag;
            numericCycle2.Enabled = flag;
            numericCycle3.Enabled = flag;

            labelCycleHeader.Enabled = flag;
            labelTimeHeader.Enabled = flag;
            labelVoltageHeader.Enabled = flag;
            labelFloatVoltage.Enabled = flag;
            labelChargeVoltage1.Enabled = flag;
            labelChargeVoltage2.Enabled = flag;
            labelChargeVoltage3.Enabled = flag;
            labelUnitFloatVoltage.Enabled = flag;
            labelUnitVoltage1.Enabled = flag;
            labelUnitVoltage2.Enabled = flag;
            labelUnitVoltage3.Enabled = flag;
            labelUnitTime1.Enabled = flag;
            labelUnitTime2.Enabled = flag;
            labelUnitTime3.Enabled = flag;
            labelUnitCycle2.Enabled = flag;
            labelUnitCycle3.Enabled = flag;
        }

        /// <summary>
        /// Called with the negation of CalculateLadeMax: the charge-max percent is editable only
        /// when it is not computed.
        /// </summary>
        private void SetManLoadControlsState(bool flag)
        {
            numericChargeMaxPercent.Enabled = flag;
            labelChargeMaxPercent.Enabled = flag;
            labelBatteryCapacity.Enabled = flag;
        }

        #region UI Events
        /// <summary>
        /// Handles the form's HelpRequested event; buttonHelp goes through
        /// FormLaderegelung_HelpRequested to the same help topic.
        /// </summary>
        private void EhelpRequested(object sender, HelpEventArgs e)
        {
            ConfigController ctrl = new ConfigController();
            ctrl.ShowHelp(HelpIDs.BatterieLaderegelung);
        }

        //
        // INITIALIZATION
        //
        #region INITIALIZATION /////////////////////////////////////
        private void GetDataFromModel(ClusterModel a)
        {
            // Setting the percent value below can raise ValueChanged, which fills the capacity
            // label.
            this.m_IsLoading = true;
            numericChargeMaxPercent.Value = a.Batterie.LadeMaxProzent.Value;
            checkBoxCalculateChargeMax.Checked = a.Batterie.CalculateLadeMax.Value;
            SetManLoadControlsState(!a.Batterie.CalculateLadeMax.Value);
            // checkBoxStandardLoadValues_CheckedChanged does not check m_IsLoading, so checking it
            // here may load standard values; SetOsgValues comes after so the editors end up
            // showing this model's values.
            checkBoxStandardLoadValues.Checked = a.Batterie.UseStandardLoadValues.Value;
            SetLoadControlsState(!a.Batterie.UseStandardLoadValues.Value);
            SetOsgValues(a);
            this.m_IsLoading = false;
        }
        #endregion

        //
        // CANCEL, APPLY, OK, RESTORE
        //
        #region CANCEL, APPLY, OK //////////////////////////////////
        private void InitializeBindings(ClusterModel a)
        {
            //
            // INITIAL BINDINGS
            //
            // The bindings only read the model: the editors show the charge times in minutes where
            // the model holds seconds, and Cancel must leave the model as it was, so only OK
            // writes back, through SaveChanges.
            this.numericFloatVoltage.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.ULadeFloat, "Value", false, DataSourceUpdateMode.Never));
            numericChargeVoltage1.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.ULade1, "Value", false, DataSourceUpdateMode.Never));
            numericChargeVoltage2.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.ULade2, "Value", false, DataSourceUpdateMode.Never));
            numericChargeVoltage3.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.ULade3, "Value", false, DataSourceUpdateMode.Never));
            numericChargeTime1.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.Lade1, "Value", false, DataSourceUpdateMode.Never));
            numericChargeTime2.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.Lade2, "Value", false, DataSourceUpdateMode.Never));
            numericChargeTime3.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.Lade3, "Value", false, DataSourceUpdateMode.Never));
            numericCycle2.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.Zyklus2, "Value", false, DataSourceUpdateMode.Never));
            numericCycle3.DataBindings.Add(new System.Windows.Forms.Binding("Value", a.Batterie.Zyklus3, "Value", false, DataSourceUpdateMode.Never));

            //
            // INITIAL BINDINGS DONE
            //
        }

        /// <summary>
        /// Fills the nine charge editors only; the checkboxes and percent editor are set by
        /// GetDataFromModel.
        /// </summary>
        private void SetOsgValues(ClusterModel a)
        {
            this.numericFloatVoltage.Value = a.Batterie.ULadeFloat.Value;
            numericChargeVoltage1.Value = a.Batterie.ULade1.Value;
            numericChargeVoltage2.Value = a.Batterie.ULade2.Value;
            numericChargeVoltage3.Value = a.Batterie.ULade3.Value;
            // The model stores charge times in seconds, as the simulation counts them, while the
            // editors show minutes, so each value is divided by 60 here; 90 seconds appears as 1.5.
            numericChargeTime1.Value = a.Batterie.Lade1.Value / 60.0;
            numericChargeTime2.Value = a.Batterie.Lade2.Value / 60.0;
            numericChargeTime3.Value = a.Batterie.Lade3.Value / 60.0;
            numericCycle2.Value = a.Batterie.Zyklus2.Value;
            numericCycle3.Value = a.Batterie.Zyklus3.Value;
        }

        private void SaveChanges(ClusterModel a)
        {
            //
            // WRITING BACK GUI VALUES TO MODEL
            //
            a.Batterie.CalculateLadeMax.Value = checkBoxCalculateChargeMax.Checked;
            // The percent editor limits input to 0 through 1000.
            a.Batterie.LadeMaxProzent.Value = Convert.ToDouble(numericChargeMaxPercent.Value);
            a.Batterie.UseStandardLoadValues.Value = checkBoxStandardLoadValues.Checked;
            a.Batterie.ULadeFloat.Value = Convert.ToDouble(numericFloatVoltage.Value);
            a.Batterie.ULade1.Value = Convert.ToDouble(numericChargeVoltage1.Value);
            a.Batterie.ULade2.Value = Convert.ToDouble(numericChargeVoltage2.Value);
            a.Batterie.ULade3.Value = Convert.ToDouble(numericChargeVoltage3.Value);
            // This multiplies by 60 to turn the minutes shown in the editor back into the seconds
            // the model holds, the reverse of SetOsgValues; 1.5 is stored as 90.
            a.Batterie.Lade1.Value = Convert.ToDouble(numericChargeTime1.Value) * 60;
            a.Batterie.Lade2.Value = Convert.ToDouble(numericChargeTime2.Value) * 60;
            a.Batterie.Lade3.Value = Convert.ToDouble(numericChargeTime3.Value) * 60;
            a.Batterie.Zyklus2.Value = Convert.ToDouble(numericCycle2.Value);
            a.Batterie.Zyklus3.Value = Convert.ToDouble(numericCycle3.Value);
            //
            // WRITING BACK DONE
            //
        }

        private void buttonOk_Click(object sender, EventArgs e)
        {
            // Writes to the global model's cluster at clusterIndex; the designer also sets
            // DialogResult.OK on this button.
            this.SaveChanges(ModelClass.Instance.Clusterkonfiguration.Clusters[clusterIndex]);
            this.Close();
        }

        private void buttonSaveDefaults_Click(object sender, EventArgs e)
        {
            // A fresh ClusterModel receives the editor values so the selected cluster is left
            // unchanged; only the battery-model parameters are stored from it.
            ClusterModel c = new ClusterModel();
            this.SaveChanges(c);
            c.Batterie.StoreZBatteryModelsParms();
        }

        /// <summary>
        /// Besides the Cancel button, the designer wires this to the form's Leave event, so leaving
        /// the form also closes it without saving.
        /// </summary>
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Wired to buttonHelp's Click; the form is brought to the front before the help opens.
        /// </summary>
        private void FormLaderegelung_HelpRequested(object sender, EventArgs e)
        {
            this.BringToFront();
            ConfigController ctrl = new ConfigController();
            ctrl.ShowHelp(HelpIDs.BatterieLaderegelung);
        }

        private void buttonRestoreDefaults_Click(object sender, EventArgs e)
        {
            // Defaults are read into a fresh ClusterModel and shown in the editors and checkboxes;
            // the selected cluster changes only if OK is pressed afterwards.
            ClusterModel c = new ClusterModel();
            c.Batterie.RestoreZBatteryModelsParms();
            this.GetDataFromModel(c);
        }

        private void checkBoxCalculateChargeMax_CheckedChanged(object sender, EventArgs e)
        {
            if (this.m_IsLoading)
                return;

            // On checking, the editor is disabled and reset to the percent stored in the global
            // model's cluster, dropping any value typed since the dialog opened.
            if (checkBoxCalculateChargeMax.Checked)
            {
                this.SetManLoadControlsState(false);
                this.numericChargeMaxPercent.Value = ModelClass.Instance.Clusterkonfiguration.Clusters[clusterIndex].Batterie.LadeMaxProzent.Value;
            }
            else
            {
                this.SetManLoadControlsState(true);
            }
        }

        private void checkBoxStandardLoadValues_CheckedChanged(object sender, EventArgs e)
        {
            // On checking, a fresh ClusterModel is filled with the standard load values and only
            // its charge values are shown, disabled; unchecking re-enables the editors but keeps
            // whatever they show.
            if (checkBoxStandardLoadValues.Checked)
            {
                ClusterModel c = new ClusterModel();
                c.Batterie.UseStandardLoadValues.Value = true;
                BatterieModelOffGrid.SetStandardLoadValues(c.Batterie);
                SetLoadControlsState(false);
                SetOsgValues(c);
            }
            else
            {
                SetLoadControlsState(true);
            }
        }

        private void numericChargeMaxPercent_ValueChanged(object sender, EventArgs e)
        {
            // Reads the capacity from the global model's cluster, not from the model the dialog
            // was opened with.
            ClusterModel c = ModelClass.Instance.Clusterkonfiguration.Clusters[clusterIndex];
            // For example, 200 Ah at 80 percent gives 200 * 80 / 100 = 160.
            this.m_BatteryCapacityAh = c.BattKapAh * Convert.ToDouble(this.numericChargeMaxPercent.Value) / 100.0;

            // The computed capacity is rounded with Round(1) before it is placed into the label's
            // resource format.
            string text = this.m_BatteryCapacityAh.Round(1).ToString();
            labelBatteryCapacity.Text = string.Format(Properties.Resources.RS_Batteriekapazitaet2, Properties.Resources.RS_Batteriekapazitaet, text);
        }
        #endregion
        #endregion
    }
}
