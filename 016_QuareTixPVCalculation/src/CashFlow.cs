/*
 * Holds a set of double-valued aggregate figures and a list of PeriodResults, and does no
 * calculation of its own. Every value is read and written through a property that passes straight
 * to its backing field. The constructor sets every aggregate to zero and seeds the list with one
 * PeriodResults whose own figures are all zero, so a new instance already has one list entry. The
 * list is handed out by reference, so whoever fills it changes this object's state directly.
 */
using System.Collections.Generic;


namespace QuareTix.PV.Calculation
{
    public class CashFlow
    {
        #region default constructor
        /// <summary>
        /// The float literals widen exactly to 0.0 as doubles, so every aggregate starts at zero.
        /// C# gives an unassigned double field the same value, so these assignments only make the
        /// start value explicit.
        /// </summary>
        public CashFlow()
        {
            //Floats
            EigenfinanzierungGesamt = 0.0f;
            EinspeiseverguetungGesamt = 0.0f;
            EinsparungGesamt = 0.0f;
            AbschreibungenGesamt = 0.0f;
            SummeInvestitionenGesamt = 0.0f;
            SummeFoerderungenGesamt = 0.0f;
            SummeKreditzahlungenGesamt = 0.0f;
            SummeKreditzinsenGesamt = 0.0f;
            ErgebnisVorSteuernGesamt = 0.0f;
            SteuererstattungGesamt = 0.0f;
            ErgebnisNachSteuernGesamt = 0.0f;
            CashFlowNachSteuernGesamt = 0.0f;
            ZahlungsfolgenVerzinsung = 0.0f;

            //Lists
            m_periodenErgebnisse = new List<PeriodResults>();

            // Adds a first entry before any caller can touch the list. A fresh instance therefore
            // has Count 1, not 0, and index 0 holds a PeriodResults with Periode 0. An Add made
            // after construction lands at index 1.
            PeriodenErgebnisse.Add(new PeriodResults());
        }
        #endregion

        #region fields
        #region floats

        /// <summary>
        /// Backing field for EigenfinanzierungGesamt. Like the other twelve doubles in this region
        /// it has no range check, so negative values, NaN and infinity are stored as given.
        /// </summary>
        private double m_eigenfinanzierungGesamt;

        private double m_einspeiseverguetungGesamt;

        private double m_einsparungGesamt;

        private double m_abschreibungenGesamt;

        private double m_summeInvestitionenGesamt;

        private double m_summeFoerderungenGesamt;

        private double m_summeKreditzahlungenGesamt;

        private double m_summeKreditzinsenGesamt;

        private double m_ergebnisVorSteuernGesamt;

        private double m_steuererstattungGesamt;

        private double m_ergebnisNachSteuernGesamt;

        private double m_cashFlowNachSteuernGesamt;

        private double m_zahlungsfolgenVerzinsung;
        #endregion

        #region other

        /// <summary>
        /// The only reference-type state in the class. It is created in the constructor and can be
        /// replaced wholesale through the PeriodenErgebnisse setter.
        /// </summary>
        private List<PeriodResults> m_periodenErgebnisse;
        #endregion
        #endregion

        #region properties
        /// <summary>
        /// Each aggregate property is a plain pass-through: set stores the value unchanged and get
        /// returns the last stored value. A repeated set overwrites the earlier value rather than
        /// adding to it.
        /// </summary>
        public double EigenfinanzierungGesamt
        {
            get
            {
                return m_eigenfinanzierungGesamt;
            }
            set
            {
                m_eigenfinanzierungGesamt = value;
            }
        }

        public double EinspeiseverguetungGesamt
        {
            get
            {
                return m_einspeiseverguetungGesamt;
            }
            set
            {
                m_einspeiseverguetungGesamt = value;
            }
        }

        public double EinsparungGesamt
        {
            get
            {
                return m_einsparungGesamt;
            }
            set
            {
                m_einsparungGesamt = value;
            }
        }

        public double AbschreibungenGesamt
        {
            get
            {
                return m_abschreibungenGesamt;
            }
            set
            {
                m_abschreibungenGesamt = value;
            }
        }

        public double SummeInvestitionenGesamt
        {
            get
            {
                return m_summeInvestitionenGesamt;
            }
            set
            {
                m_summeInvestitionenGesamt = value;
            }
        }

        public double SummeFoerderungenGesamt
        {
            get
            {
                return m_summeFoerderungenGesamt;
            }
            set
            {
                m_summeFoerderungenGesamt = value;
            }
        }

        public double SummeKreditzahlungenGesamt
        {
            get
            {
                return m_summeKreditzahlungenGesamt;
            }
            set
            {
                m_summeKreditzahlungenGesamt = value;
            }
        }

        public double SummeKreditzinsenGesamt
        {
            get
            {
                return m_summeKreditzinsenGesamt;
            }
            set
            {
                m_summeKreditzinsenGesamt = value;
            }
        }

        public double ErgebnisVorSteuernGesamt
        {
            get
            {
                return m_ergebnisVorSteuernGesamt;
            }
            set
            {
                m_ergebnisVorSteuernGesamt = value;
            }
        }

        public double SteuererstattungGesamt
        {
            get
            {
                return m_steuererstattungGesamt;
            }
            set
            {
                m_steuererstattungGesamt = value;
            }
        }

        public double ErgebnisNachSteuernGesamt
        {
            get
            {
                return m_ergebnisNachSteuernGesamt;
            }
            set
            {
                m_ergebnisNachSteuernGesamt = value;
            }
        }

        public double CashFlowNachSteuernGesamt
        {
            get
            {
                return m_cashFlowNachSteuernGesamt;
            }
            set
            {
                m_cashFlowNachSteuernGesamt = value;
            }
        }

        /// <summary>
        /// Each of the other twelve aggregates matches a PeriodResults property once the Gesamt
        /// suffix is dropped. This one has no same-named per-period property there.
        /// </summary>
        public double ZahlungsfolgenVerzinsung
        {
            get
            {
                return m_zahlungsfolgenVerzinsung;
            }
            set
            {
                m_zahlungsfolgenVerzinsung = value;
            }
        }

        /// <summary>
        /// The getter returns the live list, not a copy, so a caller's Add or Clear changes this
        /// instance. The setter accepts any list, including null. After a null is set, the getter
        /// returns null and the entry added by the constructor can no longer be reached through
        /// this property.
        /// </summary>
        public List<PeriodResults> PeriodenErgebnisse
        {
            get
            {
                return m_periodenErgebnisse;
            }
            set
            {
                m_periodenErgebnisse = value;
            }
        }
        #endregion
    }
}
