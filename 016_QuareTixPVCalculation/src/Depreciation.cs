/*
 * Holds depreciation settings as plain mutable properties with defaults and no logic.
 */
using System.Xml.Serialization;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Calculation
{
    public class Depreciation
    {
        #region properties

        public int Abschreibungsart { get; set; }

        public double Abschreibungsrate { get; set; }

        public double Abschreibungsdauer { get; set; }

        #endregion properties

        #region constructor

        public Depreciation()
        {
            this.Abschreibungsart = 0;
            this.Abschreibungsdauer = 20;
            // 0.05 equals 1/20 of the default duration, but nothing ties the rate and duration
            // together; the float literal widens to a double slightly off 0.05.
            this.Abschreibungsrate = 0.05f;
        }

        #endregion constructor
    }
}
