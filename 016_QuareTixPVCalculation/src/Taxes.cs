/*
 * Holds tax settings with defaults and no logic; both marginal rates start equal and the
 * second-rate flag starts off.
 */
using System.Xml.Serialization;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Calculation
{
    public class Taxes
    {
        #region properties

        public bool Steuernberuecksichtigen { get; set; }

        public bool Umsatzsteuerbefreiung { get; set; }	

        public double Umsatzsteuersatz { get; set; }

        public double SteuersatzAenderungszeitpunkt { get; set; }

        public double Grenzsteuersatz1 { get; set; }

        public double Grenzsteuersatz2 { get; set; }

        public bool ZweiterSteuersatz { get; set; }

        #endregion properties

        #region constructors

        public Taxes()
        {
            this.Steuernberuecksichtigen = false;
            this.Umsatzsteuerbefreiung = false;
            // The float literals here and below widen to doubles that differ slightly from 0.19
            // and 0.15.
            this.Umsatzsteuersatz = 0.19f;
            // A double literal, so this default is exactly 10.
            this.SteuersatzAenderungszeitpunkt = 10.0;
            this.Grenzsteuersatz1 = 0.15f;
            this.Grenzsteuersatz2 = 0.15f;
            this.ZweiterSteuersatz = false;
        }

        #endregion constructors
    }
}
