/*
 * Holds the figures for one period as 21 double properties. Each is a pass-through to its own
 * backing field, with no validation and no derived values. The constructor zeroes 16 of them
 * explicitly. The other five (Betriebskosten, Verbrauchskosten, SonstigeKosten, Einmalzahlungen,
 * SonstErloeseEinsparungen) are not assigned there but still start at 0.0 as default double
 * fields, so every property of a new instance reads zero. CashFlow seeds its PeriodenErgebnisse
 * list with one instance, and twelve properties here share their names, minus the Gesamt suffix,
 * with CashFlow's aggregates.
 */
namespace QuareTix.PV.Calculation
{
    public class PeriodResults
    {
        #region default constructor
        /// <summary>
        /// Periode starts at 0 like every other field, so the entry CashFlow adds at construction
        /// reports period 0 until a caller changes it.
        /// </summary>
        public PeriodResults()
        {
            //Floats
            Periode = 0.0f;
            Eigenfinanzierung = 0.0f;
            Einspeiseverguetung = 0.0f;
            Einsparung = 0.0f;
            Abschreibungen = 0.0f;
            SummeInvestitionen = 0.0f;
            SummeFoerderungen = 0.0f;
            SummeKreditzahlungen = 0.0f;
            SummeKreditzinsen = 0.0f;
            ErgebnisVorSteuern = 0.0f;
            Steuererstattung = 0.0f;
            AusstehendeKreditzahlungen = 0.0f;
            ErgebnisNachSteuern = 0.0f;
            CashFlowNachSteuern = 0.0f;
            KumulierterCashFlow = 0.0f;
            // The two cumulative figures also start at zero. Nothing here carries a value from one
            // instance to the next, so any running total has to be written into each instance from
            // outside the class.
            KumulierterCashFlowOhneKredite = 0.0f;
        }
        #endregion

        #region fields
        #region floats

        private double m_periode;

        private double m_eigenfinanzierung;

        /// <summary>
        /// Not assigned in the constructor. Like the four fields after it, it starts at 0.0 only
        /// through default field initialization, so adding an explicit zero there would not change
        /// behavior.
        /// </summary>
        private double m_betriebskosten;

        private double m_verbrauchskosten;

        private double m_sonstigeKosten;

        private double m_einmalzahlungen;

        private double m_sonstErloeseEinsparungen;

        private double m_einspeiseverguetung;

        private double m_einsparung;

        private double m_abschreibungen;

        private double m_summeInvestitionen;

        private double m_summeFoerderungen;

        private double m_summeKreditzahlungen;

        private double m_summeKreditzinsen;

        private double m_ergebnisVorSteuern;

        private double m_steuererstattung;

        private double m_ausstehendeKreditzahlungen;

        private double m_ergebnisNachSteuern;

        private double m_cashFlowNachSteuern;

        private double m_kumulierterCashFlow;

        private double m_kumulierterCashFlowOhneKredite;
        #endregion
        #endregion

        #region properties
        /// <summary>
        /// Periode is a double, so it accepts fractions and negatives. Nothing ties it to the
        /// instance's position in a list, so index and Periode can differ.
        /// </summary>
        public double Periode
        {
            get
            {
                return m_periode;
            }
            set
            {
                m_periode = value;
            }
        }

        public double Eigenfinanzierung
        {
            get
            {
                return m_eigenfinanzierung;
            }
            set
            {
                m_eigenfinanzierung = value;
            }
        }

        /// <summary>
        /// Betriebskosten and the four properties after it have no same-named aggregate in
        /// CashFlow. Eigenfinanzierung, just before them, does have one.
        /// </summary>
        public double Betriebskosten
        {
            get
            {
                return m_betriebskosten;
            }
            set
            {
                m_betriebskosten = value;
            }
        }

        public double Verbrauchskosten
        {
            get
            {
                return m_verbrauchskosten;
            }
            set
            {
                m_verbrauchskosten = value;
            }
        }

        public double SonstigeKosten
        {
            get
            {
                return m_sonstigeKosten;
            }
            set
            {
                m_sonstigeKosten = value;
            }
        }

        public double Einmalzahlungen
        {
            get
            {
                return m_einmalzahlungen;
            }
            set
            {
                m_einmalzahlungen = value;
            }
        }

        public double SonstErloeseEinsparungen
        {
            get
            {
                return m_sonstErloeseEinsparungen;
            }
            set
            {
                m_sonstErloeseEinsparungen = value;
            }
        }

        public double Einspeiseverguetung
        {
            get
            {
                return m_einspeiseverguetung;
            }
            set
            {
                m_einspeiseverguetung = value;
            }
        }

        public double Einsparung
        {
            get
            {
                return m_einsparung;
            }
            set
            {
                m_einsparung = value;
            }
        }

        public double Abschreibungen
        {
            get
            {
                return m_abschreibungen;
            }
            set
            {
                m_abschreibungen = value;
            }
        }

        public double SummeInvestitionen
        {
            get
            {
                return m_summeInvestitionen;
            }
            set
            {
                m_summeInvestitionen = value;
            }
        }

        public double SummeFoerderungen
        {
            get
            {
                return m_summeFoerderungen;
            }
            set
            {
                m_summeFoerderungen = value;
            }
        }

        public double SummeKreditzahlungen
        {
            get
            {
                return m_summeKreditzahlungen;
            }
            set
            {
                m_summeKreditzahlungen = value;
            }
        }

        public double SummeKreditzinsen
        {
            get
            {
                return m_summeKreditzinsen;
            }
            set
            {
                m_summeKreditzinsen = value;
            }
        }

        /// <summary>
        /// ErgebnisVorSteuern, Steuererstattung and ErgebnisNachSteuern are independent fields.
        /// Setting one does not update the others, so keeping them consistent falls to the code
        /// that writes them.
        /// </summary>
        public double ErgebnisVorSteuern
        {
            get
            {
                return m_ergebnisVorSteuern;
            }
            set
            {
                m_ergebnisVorSteuern = value;
            }
        }

        public double Steuererstattung
        {
            get
            {
                return m_steuererstattung;
            }
            set
            {
                m_steuererstattung = value;
            }
        }

        /// <summary>
        /// Unlike most figures here, AusstehendeKreditzahlungen has no Gesamt counterpart in
        /// CashFlow, so it exists only per period.
        /// </summary>
        public double AusstehendeKreditzahlungen
        {
            get
            {
                return m_ausstehendeKreditzahlungen;
            }
            set
            {
                m_ausstehendeKreditzahlungen = value;
            }
        }

        public double ErgebnisNachSteuern
        {
            get
            {
                return m_ergebnisNachSteuern;
            }
            set
            {
                m_ergebnisNachSteuern = value;
            }
        }

        public double CashFlowNachSteuern
        {
            get
            {
                return m_cashFlowNachSteuern;
            }
            set
            {
                m_cashFlowNachSteuern = value;
            }
        }

        /// <summary>
        /// KumulierterCashFlow and KumulierterCashFlowOhneKredite are plain stored values, not
        /// computed from CashFlowNachSteuern or from earlier periods. Reading either returns
        /// whatever was last set, or zero if nothing was.
        /// </summary>
        public double KumulierterCashFlow
        {
            get
            {
                return m_kumulierterCashFlow;
            }
            set
            {
                m_kumulierterCashFlow = value;
            }
        }

        public double KumulierterCashFlowOhneKredite
        {
            get
            {
                return m_kumulierterCashFlowOhneKredite;
            }
            set
            {
                m_kumulierterCashFlowOhneKredite = value;
            }
        }
        #endregion
    }
}
