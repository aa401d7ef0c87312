/*
 * Holds the unit and list-separator choices for an export and turns the unit choices into numbers.
 * Units are kept as resource strings, and every check compares by string equality against the
 * fields filled in the constructor. The unit fields must therefore hold one of those exact
 * strings. GetEnergyFactor and GetTemperatureOffset give the scale and offset for exported values.
 */
namespace QuareTix.PV.Main.Model.Serialization
{
    using System.Globalization;

    public class ExportOptions
    {
        public string EnergyUnit;

        public string TemperatureUnit;

        public string ListSeparator;

        public string ListSeparatorCustom;

        public string kWh;

        public string Wh;

        public string Ws;

        public string K;

        public string C;

        public string Tab;

        #region Ctor
        /// <summary>
        /// The unit strings are loaded first because the defaults below copy them. With these
        /// defaults, IsListSepSystem returns true.
        /// </summary>
        public ExportOptions()
        {
            this.kWh = Properties.Resources.RS_kWh;
            this.Wh = Properties.Resources.RS_Wh;
            this.Ws = Properties.Resources.RS_Ws;
            this.K = Properties.Resources.RS_K;
            this.C = Properties.Resources.RS_C;
            this.Tab = Properties.Resources.RS_Tab;

            this.EnergyUnit = this.kWh;
            this.TemperatureUnit = this.C;
            this.ListSeparator = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
            this.ListSeparatorCustom = this.Tab;
        }
        #endregion

        #region Methoden
        public string GetLabelTextForSeparator()
        {
            // Reads the current culture's separator, not ListSeparator, and pairs a known one with
            // its resource name. For example, ";" gives the semicolon text followed by ";". A tab
            // is shown as the two characters backslash and t, and any other separator is returned
            // bare.
            return CultureInfo.CurrentCulture.TextInfo.ListSeparator.Equals(";") ?
                        Properties.Resources.RS_Semikolon + ";" : 
                        CultureInfo.CurrentCulture.TextInfo.ListSeparator.Equals(this.Tab) ?
                            Properties.Resources.RS_Tabulator + "\\t" :
                            CultureInfo.CurrentCulture.TextInfo.ListSeparator.Equals(",") ?
                                Properties.Resources.RS_Komma + "," :
                                CultureInfo.CurrentCulture.TextInfo.ListSeparator;
        }

        public bool IsEnergyInKWh()
        {
            return this.EnergyUnit.Equals(this.kWh);
        }

        public bool IsEnergyInWh()
        {
            return this.EnergyUnit.Equals(this.Wh);
        }

        public bool IsTemperatureInC()
        {
            return this.TemperatureUnit.Equals(this.C);
        }

        public bool IsListSepSystem()
        {
            return this.ListSeparator.Equals(
                CultureInfo.CurrentCulture.TextInfo.ListSeparator);
        }

        public double GetEnergyFactor()
        {
            // Ws gives 1, Wh gives 1/3600, and every other unit, kWh included, gives 1/3,600,000.
            // So 7,200,000 times the kWh factor is 2.
            return this.EnergyUnit.Equals(this.Ws) ?
                1 :
                this.EnergyUnit.Equals(this.Wh) ?
                    1d / 3600d :
                    1d / 3600000d;
        }

        public double GetTemperatureOffset()
        {
            return this.TemperatureUnit.Equals(this.K) ?
                0 :
                273.15;
        }
        #endregion
    }
}
