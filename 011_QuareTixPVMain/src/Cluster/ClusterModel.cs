/*
 * Holds one battery cluster, made of a battery model, a battery-inverter model and GUI-bound
 * counts, and derives capacity, cluster power and maximum charge current from them. The string
 * count is the battery count divided by the batteries per series string. Capacity in Ah scales
 * with the number of strings, and capacity in kWh also multiplies by the series voltage. Cluster
 * power picks one inverter rating according to the maximum-consumption duration read from
 * ModelClass.Instance.
 */
using QuareTix.PV.Main.Properties;
using QuareTix.Common;
using System.Xml.Schema;
using System.Diagnostics.CodeAnalysis;

namespace QuareTix.PV.Main.Cluster
{
    public class ClusterModel
    {
        #region Fields

        public ValueForGui<int> AnzahlBatt { get; set; }
        public int AnzahlBattReihe { get; set; }
        private string _ClusterName;
        public ValueForGui<int> AnzahlWR { get; set; }
        public BatteriewechselrichterModel BattWechselrichter;

        public BatterieModelOffGrid Batterie;

        #endregion

        #region Constructors

        public ClusterModel()
        {
            Batterie = new BatterieModelOffGrid();
            BattWechselrichter = new BatteriewechselrichterModel();
						AnzahlWR = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzahlBatWR);
						AnzahlBatt = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzahlBatt);
						// The default is 6 batteries in series per string. AnzahlBattStraenge
						// divides by this value, so it must not be zero.
						AnzahlBattReihe = 6;
            ClusterName = Resources.RS_System1;
        }
        #endregion

        #region Properties

        public double BattKapAh
        {
            get
            {
                // With Cnenn 200 Ah and 12 batteries at 6 per string, there are 2 strings, giving
                // 400 Ah.
                return AlsavexExtensionMethods.Round(Batterie.Cnenn * AnzahlBattStraenge, 2);
            }
        }

        public double BattKapKWh
        {
            get
            {
                // With a RatedVoltage of 12, the series voltage is 72, so 400 Ah gives 400 * 72 /
                // 1000 = 28.8 kWh.
                return AlsavexExtensionMethods.Round((BattKapAh * UBattGesamtIst) / 1000, 2);
            }
        }

        public string ClusterName
        {
            get { return _ClusterName; }
            set
            {
                _ClusterName = value;
            }
        }

        public double GetClusterleistung
        {
            get
            {
                // A duration of 0.5 or less uses the 30-minute power, above 1 uses the rated power
                // at 25C, and anything between uses the 60-minute power. For example, 3 inverters
                // with AC_60MinPower 5000 at duration 0.75 give 15.
                if (ModelClass.Instance.VerbrauchData.VerbrauchsleistungMaxZeit <= 0.5)
                    return AnzahlWR.Value * BattWechselrichter.Parameter.AC_30MinPower / 1000.0;
                if (ModelClass.Instance.VerbrauchData.VerbrauchsleistungMaxZeit > 1)
                    return AnzahlWR.Value * BattWechselrichter.Parameter.AC_RatedPower_25C / 1000.0;
                return AnzahlWR.Value * BattWechselrichter.Parameter.AC_60MinPower / 1000.0;

            }
        }

        public int AnzahlBattStraenge
        {
            get
            {
                // Integer division truncates, so 13 batteries at 6 per string give 2 strings and
                // the leftover battery is not counted.
                return AnzahlBatt.Value / AnzahlBattReihe;
            }
        }

        public double MaxLadestrom
        {
            get
            {
                // When CalculateLadeMax is set, the limit is the inverter battery current times
                // the inverter count. Otherwise it is a percentage of capacity, so 20 % of 400 Ah
                // gives 80.
                if (Batterie.CalculateLadeMax.Value)
                    return BattWechselrichter.Parameter.Batt_MaxCurrent * AnzahlWR.Value;
                return Batterie.LadeMaxProzent.Value * BattKapAh / 100;
            }
        }

        public double UBattGesamtIst
        {
            get
            {
                return Batterie.RatedVoltage * AnzahlBattReihe;
            }
        }
        #endregion
    }
}
