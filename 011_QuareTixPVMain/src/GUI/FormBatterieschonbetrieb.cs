/*
 * Lets the user edit the battery-protection settings of one cluster: three SOC stage values and
 * two pairs of times. The constructor binds the SOC editors one way to the selected cluster,
 * copies SOC values and times into the controls, and caches each time as minutes since midnight.
 * When a time editor loses focus, CheckInput refills empty editors from that cache and refreshes
 * it, then MCHGGetCorrectTime rounds the edited time and pushes it away from its paired time. OK
 * writes the controls into ModelClass.Instance's cluster, not into the constructor's data object;
 * Reset and Reload only show defaults from a fresh ClusterModel.
 */
using System;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Cluster;

namespace QuareTix.PV.Main.GUI
{
    public partial class FormBatterieschonbetrieb : Form
    {
        /// <summary>
        /// Step in minutes for rounding, and the smallest gap kept between paired times; it matches
        /// the 15-minute spin increment of the time editors.
        /// </summary>
        private const int MaskIncrement = 15;

        /// <summary>
        /// Index into Clusters of both the constructor's model and
        /// ModelClass.Instance.Clusterkonfiguration.
        /// </summary>
        private readonly int _clusterIndex;

        // berechnete Minuten
        private int _minT1;
        /// <summary>
        /// _minT1 pairs with _minT2 (stage 1 editors) and _minT3 with _minT4 (stage 2 editors);
        /// each holds hour*60+minute and is refreshed by DataModelToControls and CheckInput.
        /// </summary>
        private int _minT2;
        private int _minT3;
        private int _minT4;

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="data"> Hauptmodel - hier die Batterieschonung</param>
        /// <param name="SelectedCluster">Cluster Index</param>
        public FormBatterieschonbetrieb(ClusterkonfigurationModel data, int SelectedCluster)
        {
            // Must run first, since every later line uses the designer-created controls.
            InitializeComponent();
            GuiConfig.Instance.ConfigureControls(this);

            // Farben laden
            tableLayoutPanelStufen.BackColor = ColorsPV.Instance.BackGround;
            tableLayoutPanelMain.BackColor = ColorsPV.Instance.BackGround;

            // cluster auswählen
            this._clusterIndex = SelectedCluster;

            // datenspeichern für späteren relaod
            BindDataToControls(data.Clusters[this._clusterIndex]);

            //aktuelles Model laden
            DataModelToControls(data.Clusters[this._clusterIndex]);
        }


		/// <summary>
		/// Reverting makes an invalid entry fall back to the previous value instead of staying in
		/// the editor.
		/// </summary>
		private void maskedEditPruefung_MaskValidationError(object sender, Infragistics.Win.UltraWinMaskedEdit.MaskValidationErrorEventArgs e)
		{
			e.Revert = true;
		}

		private void help(object sender, HelpEventArgs e)
		{
			var config = new ConfigController();
			config.ShowHelp(HelpIDs.BatterieSchonbetrieb);
		}

        #region model to controls
        /// <summary>
        /// The cached minutes are read back from the editors rather than the model, so they match
        /// what is shown; 07:30 gives 7*60+30 = 450.
        /// </summary>
        private void DataModelToControls(ClusterModel a)
        {
			ltValueStufe1.Value = a.BattWechselrichter.SocStufe1.Value;
			ltValueStufe2.Value = a.BattWechselrichter.SocStufe2.Value;
			ltValueStufe3.Value = a.BattWechselrichter.SocStufe3.Value;

			maskedEditTime1Stufe1.Value = a.BattWechselrichter.Time1Stufe1.Value;
            maskedEditTime2Stufe1.Value = a.BattWechselrichter.Time2Stufe1.Value;

            maskedEditTime1Stufe2.Value = a.BattWechselrichter.Time1Stufe2.Value;
            maskedEditTime2Stufe2.Value = a.BattWechselrichter.Time2Stufe2.Value;

            DateTime tTime1 = Convert.ToDateTime(maskedEditTime1Stufe1.Value);
            DateTime tTime2 = Convert.ToDateTime(maskedEditTime2Stufe1.Value);
            DateTime tTime3 = Convert.ToDateTime(maskedEditTime1Stufe2.Value);
            DateTime tTime4 = Convert.ToDateTime(maskedEditTime2Stufe2.Value);

            _minT1 = (tTime1.Hour * 60) + tTime1.Minute;
            _minT2 = (tTime2.Hour * 60) + tTime2.Minute;

            _minT3 = (tTime3.Hour * 60) + tTime3.Minute;
            _minT4 = (tTime4.Hour * 60) + tTime4.Minute;
        }

        private void ModelfromControls(ClusterModel a)
        {
            a.BattWechselrichter.Time1Stufe1.Value = maskedEditTime1Stufe1.Value.ToInvariantTime();
            a.BattWechselrichter.Time2Stufe1.Value = maskedEditTime2Stufe1.Value.ToInvariantTime();
            a.BattWechselrichter.Time1Stufe2.Value = maskedEditTime1Stufe2.Value.ToInvariantTime();
            a.BattWechselrichter.Time2Stufe2.Value = maskedEditTime2Stufe2.Value.ToInvariantTime();

            a.BattWechselrichter.SocStufe1.Value = ltValueStufe1.Value.ToInt();
            a.BattWechselrichter.SocStufe2.Value = ltValueStufe2.Value.ToInt();
            a.BattWechselrichter.SocStufe3.Value = ltValueStufe3.Value.ToInt();
        }
        #endregion

        #region Control events
        /// <summary>
        /// Rounds combiTimeMin up to a multiple of 15, then, if it lies less than 15 minutes from
        /// otherTimeMin, moves it to 15 below (clamped at 0) or 15 above (clamped at 1439).
        /// Example: 452 and 480 with increaseNeeded rounds to 465, which is not inside the window,
        /// giving "7:45"; 480 against 480 gives 465 when increasing and 495 ("8:15") when not.
        /// Minutes are not zero-padded, so 480 alone would be "8:0".
        /// </summary>
        private string MCHGGetCorrectTime(int combiTimeMin, int otherTimeMin, bool increaseNeeded)
        {
            // Values above 1425 (23:45) are left unrounded, since rounding them up would reach
            // 1440, past midnight.
            if (combiTimeMin <= 1425) while (combiTimeMin % MaskIncrement != 0) combiTimeMin++;

            if (increaseNeeded)
            {
                if (combiTimeMin > (otherTimeMin - MaskIncrement) && combiTimeMin < (otherTimeMin + MaskIncrement))
                    combiTimeMin = Math.Max(otherTimeMin - MaskIncrement, 0);
            }
            else
            {
                if (otherTimeMin > (combiTimeMin - MaskIncrement) && otherTimeMin < (combiTimeMin + MaskIncrement))
                    combiTimeMin = Math.Min(otherTimeMin + MaskIncrement, (24 * 60) - 1);
            }

            int hh = combiTimeMin / 60;
            int mm = combiTimeMin % 60;

            string tTimeString = hh + @":" + mm;

            return tTimeString;
        }

        /// <summary>
        /// btnOk also has DialogResult OK, so the dialog result is set when it closes here.
        /// </summary>
        private void Btn_Click(object sender, EventArgs e)
        {
            // neue werte übernehmen
            ModelfromControls(ModelClass.Instance.Clusterkonfiguration.Clusters[_clusterIndex]);
            Close();
        }

        /// <summary>
        /// Current control values are copied into a fresh model first, so only the four times
        /// revert to defaults and the SOC values on screen are kept.
        /// </summary>
        private void btnReset_Click(object sender, EventArgs e)
        {
            ClusterModel a = new ClusterModel();
            ModelfromControls(a);
            a.BattWechselrichter.RestoreTimeSettingsToDefault();
            DataModelToControls(a);
        }

        private void btnClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void helpBtn_Click(object sender, EventArgs e)
        {
            BringToFront();
            var config = new ConfigController();
            config.ShowHelp(HelpIDs.BatterieSchonbetrieb);
        }

        /// <summary>
        /// Unlike Reset, all parameters come from factory defaults; the stored model stays
        /// unchanged until OK is pressed.
        /// </summary>
        private void btnReload_Click(object sender, EventArgs e)
        {
            ClusterModel a = new ClusterModel();
            a.BattWechselrichter.RestoreParametersToFactoryDefaults();
            DataModelToControls(a);
        }

        /// <summary>
        /// DataSourceUpdateMode.Never means edits never flow back through the binding; the model
        /// only changes through ModelfromControls.
        /// </summary>
        private void BindDataToControls(ClusterModel a)
        {
			ltValueStufe1.DataBindings.Add(new Binding("Value", a.BattWechselrichter.SocStufe1, "Value", false, DataSourceUpdateMode.Never));
			ltValueStufe2.DataBindings.Add(new Binding("Value", a.BattWechselrichter.SocStufe2, "Value", false, DataSourceUpdateMode.Never));
			ltValueStufe3.DataBindings.Add(new Binding("Value", a.BattWechselrichter.SocStufe3, "Value", false, DataSourceUpdateMode.Never));
		}

        /// <summary>
        /// CheckInput runs first so the cached minutes hold the text just entered; the corrected
        /// value is cached only at the next CheckInput.
        /// </summary>
        private void maskedEditTime1Stufe1_Leave(object sender, EventArgs e)
        {
            CheckInput();
            maskedEditTime1Stufe1.Value = MCHGGetCorrectTime(_minT1, _minT2, true);
        }

        private void maskedEditTime1Stufe2_Leave(object sender, EventArgs e)
        {
            CheckInput();

            maskedEditTime1Stufe2.Value = MCHGGetCorrectTime(_minT3, _minT4, true);
        }

        private void maskedEditTime2Stufe1_Leave(object sender, EventArgs e)
        {
            CheckInput();
            maskedEditTime2Stufe1.Value = MCHGGetCorrectTime(_minT2, _minT1, false);
        }

        private void maskedEditTime2Stufe2_Leave(object sender, EventArgs e)
        {
            CheckInput();
            maskedEditTime2Stufe2.Value = MCHGGetCorrectTime(_minT4, _minT3, false);
        }

        /// <summary>
        /// An editor emptied by the user holds DBNull; it is refilled from the last cached minutes
        /// before Convert.ToDateTime reads all four editors, so the cache always reflects the shown
        /// times.
        /// </summary>
        private void CheckInput()
        {
            int tmpTime;

            if (maskedEditTime1Stufe1.Value == DBNull.Value)
            {
                tmpTime = (_minT1 / 60);
                maskedEditTime1Stufe1.Value = tmpTime + @":" + (_minT1 % 60);
            }
            if (maskedEditTime2Stufe1.Value == DBNull.Value)
            {
                tmpTime = (_minT2 / 60);
                maskedEditTime2Stufe1.Value = tmpTime + @":" + (_minT2 % 60);
            }
            if (maskedEditTime1Stufe2.Value == DBNull.Value)
            {
                tmpTime = (_minT3 / 60);
                maskedEditTime1Stufe2.Value = tmpTime + @":" + (_minT3 % 60);
            }
            if (maskedEditTime2Stufe2.Value == DBNull.Value)
            {
                tmpTime = (_minT4 / 60);
                maskedEditTime2Stufe2.Value = tmpTime + @":" + (_minT4 % 60);
            }

            DateTime tTime1 = Convert.ToDateTime(maskedEditTime1Stufe1.Value);
            DateTime tTime2 = Convert.ToDateTime(maskedEditTime2Stufe1.Value);
            DateTime tTime3 = Convert.ToDateTime(maskedEditTime1Stufe2.Value);
            DateTime tTime4 = Convert.ToDateTime(maskedEditTime2Stufe2.Value);

            _minT1 = (tTime1.Hour * 60) + tTime1.Minute;
            _minT2 = (tTime2.Hour * 60) + tTime2.Minute;

            _minT3 = (tTime3.Hour * 60) + tTime3.Minute;
            _minT4 = (tTime4.Hour * 60) + tTime4.Minute;
        }
        #endregion
    }
}
