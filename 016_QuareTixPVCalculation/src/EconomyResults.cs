/*
 * Carries economic result figures as plain mutable properties, starting every number at zero and
 * CashFlow at a fresh instance; nothing here computes or checks the values.
 */
using System.Xml.Serialization;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Calculation
{
    public class EconomyResults
    {
        #region properties

        public double Kapitalwert { get; set; }

        public double Amortisationszeit { get; set; }

        public double Mindestlaufzeit { get; set; }

        public double Rendite { get; set; }

        public double Eigenkapitalrendite { get; set; }

        public double Stromgestehungskosten { get; set; }

        public CashFlow CashFlow { get; set; }

        #endregion properties

        #region constructor

        public EconomyResults()
        {
            this.Kapitalwert = 0;
            this.Amortisationszeit = 0;
            this.Mindestlaufzeit = 0;
            this.Rendite = 0;
            this.Eigenkapitalrendite = 0;
            this.Stromgestehungskosten = 0;
            // Created eagerly so a new result never has a null CashFlow, though the public setter
            // can still replace it with null.
            this.CashFlow = new CashFlow();
        }

        #endregion constructor
    }
}
