/*
 * Describes a payment sequence as a list of named positions plus a total and a specific value,
 * with a flag for detailed input; the classes only hold data, so nothing here derives Summe or
 * Spezifisch from the positions or keeps them in step.
 */
using System.Collections.Generic;
using System.Xml.Serialization;
using QuareTix.PV.Serialization;

namespace QuareTix.PV.Calculation
{
    public class PaymentPosition
    {
        #region properties

        public string Positionsname { get; set; }

        public double Betrag { get; set; }

        public double NutzungsdauerInJahre { get; set; }

        public double Preisaenderungsfaktor { get; set; }

        #endregion properties

        #region constructor

        public PaymentPosition()
        {
            this.Positionsname = string.Empty;
            this.Betrag = 0;
            this.NutzungsdauerInJahre = 0;
            this.Preisaenderungsfaktor = 0;
        }

        #endregion constructor
    }

    public class PaymentSequence
    {
        #region properties

        public bool DetaillierteEingabe { get; set; }

        public double Summe { get; set; }

        public double Spezifisch { get; set; }

        public List<PaymentPosition> Positionen { get; set; }

        #endregion properties

        #region constructor

        public PaymentSequence()
        {
            this.DetaillierteEingabe = false;
            this.Summe = 0;
            this.Spezifisch = 0;
            this.Positionen = new List<PaymentPosition>();
            // Seeds one empty position, so a freshly built sequence has a count of one rather than
            // zero.
            this.Positionen.Add(new PaymentPosition());
        }

        #endregion constructor
    }
}
