/*
 * Holds the inputs and the results of an economic calculation for a generator of a given power,
 * and turns its cost, revenue, subsidy and credit entries into amounts for that power. Most
 * members are plain get/set properties over private fields, and the constructor gives them
 * starting values, including a preset investment entry and one default credit. The Get... methods
 * share one pattern: each reads a PaymentSequence's Summe and its Spezifisch mode and scales Summe
 * by the generator power or by the total investment from GetGesamtInvestionskosten. GetKapitalwert
 * discounts the feed-in remuneration already stored in Results.CashFlow, so Results must be filled
 * before it is called, and GetInternerZinsfuss interpolates a rate between two such net values.
 * Read-only properties derive unit labels from resource strings, plus flags from the credit list
 * and the stored results.
 */
using System;
using System.Collections.Generic;
using System.Resources;

namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Class for the attachment of the economy model with input and output
    /// </summary>
    public class EconomyModel
    {
        #region private fields
        /// <summary>
        /// Output of the calculation; GetKapitalwert and
        /// isKreditlaufzeitLaengerAlsAmortisationsdauer read from it, so it has to be non-null when
        /// they run, which the constructor covers by assigning a new EconomyResults.
        /// </summary>
        private EconomyResults m_Results;

        /// <summary>
        /// The per-year and per-month series are only stored and handed out by their properties;
        /// the constructor starts some as empty lists and others with a single zero entry, so
        /// reading index 0 works for the latter but throws for the former.
        /// </summary>
        private List<double> m_JaehrlicheStromKostenVorher;
        private List<double> m_JaehrlicheEinsparungen;
        private List<double> m_JaehrlicheVerguetung;
        /// <summary>
        /// Single annual amounts, one per kind of remuneration, all set to zero by the constructor.
        /// </summary>
        private double m_JaehrlicheEinspeiseverguetung;
        private double m_JaehrlicheEigenverbrauchsverguetung;
        private double m_JaehrlicheErzeugungsverguetung;
        private double m_JaehrlicheVerguetungAusDirektvermarktung;
        private List<double> m_SpezifischeEinspeiseverguetung;
        private List<double> m_SpezifischeEigenverbrauchsverguetung;
        private List<double> m_SpezifischeErzeugungssverguetung;
        private List<double> m_MonatlicheEinsparungen;
        private List<double> m_MonatlicheVerguetung;
        /// <summary>
        /// Generator power; GetKapitalwert passes it to GetGesamtInvestionskosten, so with
        /// Investitionen in mode 1 it scales the investment subtracted there.
        /// </summary>
        private double m_PVLeistung;
        private double m_ErzeugterStrom;
        private bool m_Bruttoangaben;
        /// <summary>
        /// Rate used in GetKapitalwert to compound each period's feed-in remuneration, as (1 +
        /// Kapitalzins) raised to the year number.
        /// </summary>
        private double m_Kapitalzins;
        private double m_Betrachtungszeitraum;
        /// <summary>
        /// Held as a double and not assigned in the constructor, so it keeps the default 0 until
        /// set from outside.
        /// </summary>
        private double m_DatumDerInbetriebnahme;
        /// <summary>
        /// Each PaymentSequence carries a Summe and a Spezifisch mode that the Get... methods
        /// interpret: 0 takes Summe as an absolute amount, 1 multiplies it by the generator power,
        /// and 2 or any higher value multiplies it by the total investment. Investitionen itself
        /// only distinguishes mode 1 (scaled by power) from every other mode (taken as absolute).
        /// </summary>
        private PaymentSequence m_Investitionen;
        private PaymentSequence m_EinmaligeZahlungen;
        private PaymentSequence m_Foerderungen;
        private PaymentSequence m_Betriebskosten;
        private PaymentSequence m_VerbrauchsgebundeneKosten;
        private PaymentSequence m_SonstigeKosten;
        private PaymentSequence m_ErlösSonstige;
        /// <summary>
        /// HatFremdkapital and GetGesamtfremdkapital iterate over every entry, so a null list
        /// throws there, while an empty list gives false and 0.
        /// </summary>
        private List<CreditModel> m_Kredite;
        /// <summary>
        /// GetAbschreibungsArt reads Abschreibungsart from the depreciation object, so that object
        /// must not be null when the property is read.
        /// </summary>
        private Taxes m_Steuern;
        private Depreciation m_Abschreibung;
        private double m_SolarElectricityMarketPrice;
        private double m_StrompreisaenderungsFaktor;
        private double m_PreisaenderungsFaktorEinspeiseverguetung;
        private double m_PreisaenderungsFaktorEigenverbrauchsverguetung;
        private double m_PreisaenderungsFaktorGrundverguetung;
        private bool m_SetTariffGueltigkeitAsInebtriebnahmeDatum;
        #endregion

        #region public attributes
        /// <summary>
        /// Even when property is public, internal is better for "Copy New Results" as this must not change in the GUI and thus must not contained in the result (property) of a button action
        /// </summary>
        public EconomyResults Results
        {
            get
            {
                return m_Results;
            }
            set
            {
                m_Results = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheStromKostenVorher
        /// </summary>
        public List<double> JaehrlicheStromKostenVorher
        {
            get
            {
                return m_JaehrlicheStromKostenVorher;
            }
            set
            {
                m_JaehrlicheStromKostenVorher = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheEinsparungen
        /// </summary>
        public List<double> JaehrlicheEinsparungen
        {
            get
            {
                return m_JaehrlicheEinsparungen;
            }
            set
            {
                m_JaehrlicheEinsparungen = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheVerguetung
        /// </summary>
        public List<double> JaehrlicheVerguetung
        {
            get
            {
                return m_JaehrlicheVerguetung;
            }
            set
            {
                m_JaehrlicheVerguetung = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheEinspeiseverguetung
        /// </summary>
        public double JaehrlicheEinspeiseverguetung
        {
            get
            {
                return m_JaehrlicheEinspeiseverguetung;
            }
            set
            {
                m_JaehrlicheEinspeiseverguetung = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheEigenverbrauchsverguetung
        /// </summary>
        public double JaehrlicheEigenverbrauchsverguetung
        {
            get
            {
                return m_JaehrlicheEigenverbrauchsverguetung;
            }
            set
            {
                m_JaehrlicheEigenverbrauchsverguetung = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheErzeugungsverguetung
        /// </summary>
        public double JaehrlicheErzeugungsverguetung
        {
            get
            {
                return m_JaehrlicheErzeugungsverguetung;
            }
            set
            {
                m_JaehrlicheErzeugungsverguetung = value;
            }
        }
        /// <summary>
        /// property for m_JaehrlicheVerguetungAusDirektvermarktung
        /// </summary>
        public double JaehrlicheVerguetungAusDirektvermarktung
        {
            get
            {
                return m_JaehrlicheVerguetungAusDirektvermarktung;
            }
            set
            {
                m_JaehrlicheVerguetungAusDirektvermarktung = value;
            }
        }
        /// <summary>
        /// property for m_SpezifischeEinspeiseverguetung
        /// </summary>
        public List<double> SpezifischeEinspeiseverguetung
        {
            get
            {
                return m_SpezifischeEinspeiseverguetung;
            }

            set
            {
                m_SpezifischeEinspeiseverguetung = value;
            }
        }
        /// <summary>
        /// property for m_SpezifischeEigenverbrauchsverguetung
        /// </summary>
        public List<double> SpezifischeEigenverbrauchsverguetung
        {
            get
            {
                return m_SpezifischeEigenverbrauchsverguetung;
            }
            set
            {
                m_SpezifischeEigenverbrauchsverguetung = value;
            }
        }
        /// <summary>
        /// property for m_SpezifischeErzeugungssverguetung
        /// </summary>
        public List<double> SpezifischeErzeugungssverguetung
        {
            get
            {
                return m_SpezifischeErzeugungssverguetung;
            }
            set
            {
                m_SpezifischeErzeugungssverguetung = value;
            }
        }
        /// <summary>
        /// property for m_MonatlicheEinsparungen
        /// </summary>
        public List<double> MonatlicheEinsparungen
        {
            get
            {
                return m_MonatlicheEinsparungen;
            }
            set
            {
                m_MonatlicheEinsparungen = value;
            }
        }
        /// <summary>
        /// property for m_MonatlicheVerguetung
        /// </summary>
        public List<double> MonatlicheVerguetung
        {
            get
            {
                return m_MonatlicheVerguetung;
            }
            set
            {
                m_MonatlicheVerguetung = value;
            }
        }
        /// <summary>
        /// property for m_PVLeistung
        /// </summary>
        public double PVLeistung
        {
            get
            {
                return m_PVLeistung;
            }
            set
            {
                m_PVLeistung = value;
            }
        }
        /// <summary>
        /// property for m_ErzeugterStrom
        /// </summary>
        public double ErzeugterStrom
        {
            get
            {
                return m_ErzeugterStrom;
            }
            set
            {
                m_ErzeugterStrom = value;
            }
        }
        /// <summary>
        /// property for m_Bruttoangaben
        /// </summary>
        public bool Bruttoangaben
        {
            get
            {
                return m_Bruttoangaben;
            }
            set
            {
                m_Bruttoangaben = value;
            }
        }
        /// <summary>
        /// property for m_Kapitalzins
        /// </summary>
        public double Kapitalzins
        {
            get
            {
                return m_Kapitalzins;
            }
            set
            {
                m_Kapitalzins = value;
            }
        }
        /// <summary>
        /// property for m_Betrachtungszeitraum
        /// </summary>
        public double Betrachtungszeitraum
        {
            get
            {
                return m_Betrachtungszeitraum;
            }
            set
            {
                m_Betrachtungszeitraum = value;
            }
        }
        /// <summary>
        /// property for m_DatumDerInbetriebnahme
        /// </summary>
        public double DatumDerInbetriebnahme
        {
            get
            {
                return m_DatumDerInbetriebnahme;
            }
            set
            {
                m_DatumDerInbetriebnahme = value;
            }
        }
        /// <summary>
        /// property for m_Investitionen
        /// </summary>
        public PaymentSequence Investitionen
        {
            get
            {
                return m_Investitionen;
            }
            set
            {
                m_Investitionen = value;
            }
        }
        /// <summary>
        /// property for m_EinmaligeZahlungen
        /// </summary>
        public PaymentSequence EinmaligeZahlungen
        {
            get
            {
                return m_EinmaligeZahlungen;
            }
            set
            {
                m_EinmaligeZahlungen = value;
            }
        }
        /// <summary>
        /// property for m_Foerderungen
        /// </summary>
        public PaymentSequence Foerderungen
        {
            get
            {
                return m_Foerderungen;
            }
            set
            {
                m_Foerderungen = value;
            }
        }
        /// <summary>
        /// propert for m_Betriebskosten
        /// </summary>
        public PaymentSequence Betriebskosten
        {
            get
            {
                return m_Betriebskosten;
            }
            set
            {
                m_Betriebskosten = value;
            }
        }
        /// <summary>
        /// property for m_VerbrauchsgebundeneKosten
        /// </summary>
        public PaymentSequence VerbrauchsgebundeneKosten
        {
            get
            {
                return m_VerbrauchsgebundeneKosten;
            }
            set
            {
                m_VerbrauchsgebundeneKosten = value;
            }
        }
        /// <summary>
        /// property for m_SonstigeKosten
        /// </summary>
        public PaymentSequence SonstigeKosten
        {
            get
            {
                return m_SonstigeKosten;
            }
            set
            {
                m_SonstigeKosten = value;
            }
        }
        /// <summary>
        /// property for m_ErlösSonstige
        /// </summary>
        public PaymentSequence SonstigeErloese
        {
            get
            {
                return m_ErlösSonstige;
            }
            set
            {
                m_ErlösSonstige = value;
            }
        }
        /// <summary>
        /// property for m_Kredite
        /// </summary>
        public List<CreditModel> Kredite
        {
            get
            {
                return m_Kredite;
            }
            set
            {
                m_Kredite = value;
            }
        }
        /// <summary>
        /// property for m_Steuern
        /// </summary>
        public Taxes Steuern
        {
            get
            {
                return m_Steuern;
            }
            set
            {
                m_Steuern = value;
            }
        }
        /// <summary>
        /// property for m_Abschreibung
        /// </summary>
        public Depreciation Abschreibung
        {
            get
            {
                return m_Abschreibung;
            }
            set
            {
                m_Abschreibung = value;
            }
        }
        /// <summary>
        /// property for m_SolarElectricityMarketPrice
        /// </summary>
        public double SolarElectricityMarketPrice
        {
            get
            {
                return m_SolarElectricityMarketPrice;
            }
            set
            {
                m_SolarElectricityMarketPrice = value;
            }
        }
        /// <summary>
        /// property for m_StrompreisaenderungsFaktor
        /// </summary>
        public double StrompreisaenderungsFaktor
        {
            get
            {
                return m_StrompreisaenderungsFaktor;
            }
            set
            {
                m_StrompreisaenderungsFaktor = value;
            }
        }
        /// <summary>
        /// property for m_PreisaenderungsFaktorEinspeiseverguetung
        /// </summary>
        public double PreisaenderungsFaktorEinspeiseverguetung
        {
            get
            {
                return m_PreisaenderungsFaktorEinspeiseverguetung;
            }
            set
            {
                m_PreisaenderungsFaktorEinspeiseverguetung = value;
            }
        }
        /// <summary>
        /// property for m_PreisaenderungsFaktorEigenverbrauchsverguetung
        /// </summary>
        public double PreisaenderungsFaktorEigenverbrauchsverguetung
        {
            get
            {
                return m_PreisaenderungsFaktorEigenverbrauchsverguetung;
            }
            set
            {
                m_PreisaenderungsFaktorEigenverbrauchsverguetung = value;
            }
        }
        /// <summary>
        /// property for m_PreisaenderungsFaktorGrundverguetung
        /// </summary>
        public double PreisaenderungsFaktorGrundverguetung
        {
            get
            {
                return m_PreisaenderungsFaktorGrundverguetung;
            }
            set
            {
                m_PreisaenderungsFaktorGrundverguetung = value;
            }
        }
        /// <summary>
        /// property for m_SetTariffGueltigkeitAsInebtriebnahmeDatum
        /// </summary>
        public bool SetTariffGueltigkeitAsInebtriebnahmeDatum
        {
            get { return m_SetTariffGueltigkeitAsInebtriebnahmeDatum; }
            set { m_SetTariffGueltigkeitAsInebtriebnahmeDatum = value; }
        }
        /// <summary>
        /// property for m_BetriebskostenEinheit
        /// </summary>
        public string BetriebskostenEinheit
        {
            get
            {
                // Maps the Betriebskosten mode to a unit label mirroring the three scalings in
                // GetGesamtJaehrlicheKosten: mode 0 gives the per-year amount text, mode 1 gives
                // the per-kWp-per-year text, and any other mode gives the
                // percent-of-investments-per-year text.
                switch ((int)Betriebskosten.Spezifisch)
                {
                    case 0:
                        return Properties.Resource.RS_Euro + Properties.Resource.RS_Jahr;
                    case 1:
                        return Properties.Resource.RS_pro_kWp + Properties.Resource.RS_Euro + Properties.Resource.RS_Pro_Jahr;
                    default:
                        return Properties.Resource.RS_Prozent + Properties.Resource.RS_DerInvestitionenProJahr;
                }

            }
        }
        /// <summary>
        /// property for m_FoerderungenEinheit
        /// </summary>
        public string FoerderungenEinheit
        {
            get
            {
                // Returns the current culture's currency symbol whatever mode Foerderungen is in.
                return System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;
            }
        }
        
        /// <summary>
        /// property for m_HatFremdkapital
        /// </summary>
        public bool HatFremdkapital
        {
            get
            {
                // Becomes true as soon as any credit has Fremdkapital above zero; the loop keeps
                // running after a hit but never resets the flag, and zero or negative amounts on
                // every credit leave it false.
                bool hatfremdkapital = false;
                foreach (CreditModel kredit in Kredite)
                {
                    if (kredit.Fremdkapital > 0)
                    {
                        hatfremdkapital = true;
                    }
                }
                return hatfremdkapital;
            }
        }
        /// <summary>
        /// property for m_InvestitionskostenEinheit
        /// </summary>
        public string InvestitionskostenEinheit
        {
            get
            {
                // The local Euro holds the current culture's currency symbol, whatever that symbol
                // is.
                string Euro = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol;
                // Mode 0 shows only the symbol; every other mode appends the per-kWp resource
                // text.
                switch ((int)Investitionen.Spezifisch)
                {
                    case 0:
                        return Euro;
                    default:
                        return Euro + Properties.Resource.RS_pro_kWp;
                }
            }
        }
        /// <summary>
        /// property for GetAbschreibungsArt
        /// </summary>
        public string GetAbschreibungsArt
        {
            get
            {
                // Type 0 gives the linear label; 1 and any unknown value both give the degressive
                // label.
                switch (Abschreibung.Abschreibungsart)
                {
                    case 0: return Properties.Resource.RS_LineareAbschreibung;
                    case 1: return Properties.Resource.RS_DegressiveAbschreibung;

                    default: return Properties.Resource.RS_DegressiveAbschreibung;
                }
            }
        }
        /// <summary>
        /// property for isKreditLaufzeitLaengerAlsAmortisationdauer
        /// </summary>
        public bool isKreditlaufzeitLaengerAlsAmortisationsdauer
        {
            get
            {
                // Strict comparison, so an equal minimum term and payback time yield false; both
                // values come from whatever was last stored in Results.
                bool kreditlaufzeitLaengerAlsAmortisationsdauer = (Results.Mindestlaufzeit > Results.Amortisationszeit) ? true : false;
                return kreditlaufzeitLaengerAlsAmortisationsdauer;
            }
        }

        #endregion
        #region EconomyModel methods

        /// <summary>
        /// Constructor of EconomyModel
        /// </summary>
        public EconomyModel()
        {

            //initialising variables to prevent Nan values in the first calculation
            Results = new EconomyResults();
            JaehrlicheStromKostenVorher = new List<double>();
            // Seeded with one zero each, unlike the per-year cost list and the specific tariff
            // lists, which start empty.
            JaehrlicheEinsparungen = new List<double> { 0 };
            JaehrlicheVerguetung = new List<double> { 0 };
            JaehrlicheEinspeiseverguetung = 0;
            JaehrlicheEigenverbrauchsverguetung = 0;
            JaehrlicheErzeugungsverguetung = 0;
            JaehrlicheVerguetungAusDirektvermarktung = 0;
            SpezifischeEinspeiseverguetung = new List<double>();
            SpezifischeEigenverbrauchsverguetung = new List<double>();
            SpezifischeErzeugungssverguetung = new List<double>();
            MonatlicheEinsparungen = new List<double> { 0 };
            MonatlicheVerguetung = new List<double> { 0 };
            // Assigned from a float literal, so the double holds the nearest float value rather
            // than exactly 3.6; the same holds for Kapitalzins and SolarElectricityMarketPrice
            // below.
            PVLeistung = 3.6f;
            ErzeugterStrom = 0;
            Bruttoangaben = false;
            Kapitalzins = 0.03f;
            Betrachtungszeitraum = 20;
            Investitionen = new PaymentSequence();
            // Preset investment of 1500 per unit of generator power, because Spezifisch is 1; with
            // the 3.6 default power GetGesamtInvestionskosten returns about 5400.
            Investitionen.Summe = 1500;
            Investitionen.Spezifisch = 1;
            // Writes into a first position that a new PaymentSequence must already contain; an
            // empty Positionen would make this indexing throw.
            Investitionen.Positionen[0].Betrag = 1500;
            Investitionen.Positionen[0].NutzungsdauerInJahre = 20;
            Investitionen.Positionen[0].Positionsname = "PV Module";
            Investitionen.Positionen[0].Preisaenderungsfaktor = 0f;
            
            EinmaligeZahlungen = new PaymentSequence();
            // Created here so the Get... methods can read Summe and Spezifisch without meeting a
            // null.
            Foerderungen = new PaymentSequence();
            Betriebskosten = new PaymentSequence();
            VerbrauchsgebundeneKosten = new PaymentSequence();
            SonstigeKosten = new PaymentSequence();
            SonstigeErloese = new PaymentSequence();
            // Starts with one default credit, so HatFremdkapital and GetGesamtfremdkapital see one
            // entry until the list is changed.
            Kredite = new List<CreditModel>() { new CreditModel() };        
            Steuern = new Taxes();
            Abschreibung = new Depreciation();
            SolarElectricityMarketPrice = 0.05f;
            StrompreisaenderungsFaktor = 0.019999999552965164;
            PreisaenderungsFaktorEinspeiseverguetung = 0;
            PreisaenderungsFaktorEigenverbrauchsverguetung = 0;
            PreisaenderungsFaktorGrundverguetung = 0;
            SetTariffGueltigkeitAsInebtriebnahmeDatum = true;
        }

        #region Methoden für die investitionskosten
        
        /// <summary>
        /// Method GetGesamtInvestionskosten
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtInvestionskosten(double gesamtgeneratorleistung)
        {
            // In mode 1 Summe is a price per unit of power and is multiplied by it, e.g. 1500 ×
            // 3.6 = 5400; mode 0 and any other mode return Summe unchanged as the total.
            if ((int)Investitionen.Spezifisch == 1)
            {
                return Investitionen.Summe * gesamtgeneratorleistung;
            }
            else
                return Investitionen.Summe;
        }

        /// <summary>
        /// Method GetGesamtInvestionskostenSpezifisch
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtInvestionskostenSpezifisch(double gesamtgeneratorleistung)
        {
            // Inverse of GetGesamtInvestionskosten: in mode 0 the stored total is spread over the
            // power, e.g. 5400 / 3.6 = 1500, and a zero power yields infinity or NaN rather than
            // an exception. Other modes return Summe unchanged.
            if ((int)Investitionen.Spezifisch == 0)
            {
                return   Investitionen.Summe/gesamtgeneratorleistung;
            }
            else
                return Investitionen.Summe;
        }
        
        /// <summary>
        /// Method GetGesamtJaehrlicheKosten
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtJaehrlicheKosten(double gesamtgeneratorleistung)
        {
            // Adds the three running-cost groups after converting each one to an annual amount;
            // the total investment is computed once up front because modes 2 and above scale by
            // it.
            double gesamtjaehrlichekosten = 0.0f;
            double umgerechnetbetriebskosten = 0.0f;
            double umgerechnetverbrauchsgebundenekosten = 0.0f;
            double umgerechnetsonstigkosten = 0.0f;
            double gesamtinvestionskosten = GetGesamtInvestionskosten(gesamtgeneratorleistung);

            // Case 2 and default give the same product, so any mode above 1 counts as a share of
            // the investment; Summe is multiplied as stored, e.g. 0.01 × 5400 = 54, so whatever
            // scale Summe is entered in carries straight into the result.
            switch ((int)Betriebskosten.Spezifisch)
            {
                case 0:
                    umgerechnetbetriebskosten = Betriebskosten.Summe;
                    break;
                case 1:
                    umgerechnetbetriebskosten = Betriebskosten.Summe * gesamtgeneratorleistung;
                    break;
                case 2:
                    umgerechnetbetriebskosten = Betriebskosten.Summe * gesamtinvestionskosten;
                    break;
                default:
                    umgerechnetbetriebskosten = Betriebskosten.Summe * gesamtinvestionskosten;
                    break;
            }
            // Consumption-bound costs go through the same three-way conversion.
            switch ((int)VerbrauchsgebundeneKosten.Spezifisch)
            {
                case 0:
                    umgerechnetverbrauchsgebundenekosten = VerbrauchsgebundeneKosten.Summe;
                    break;
                case 1:
                    umgerechnetverbrauchsgebundenekosten = VerbrauchsgebundeneKosten.Summe * gesamtgeneratorleistung;
                    break;
                case 2:
                    umgerechnetverbrauchsgebundenekosten = VerbrauchsgebundeneKosten.Summe * gesamtinvestionskosten;
                    break;
                default:
                    umgerechnetverbrauchsgebundenekosten = VerbrauchsgebundeneKosten.Summe * gesamtinvestionskosten;
                    break;
            }
            // There is no explicit case 2 here, but default yields the same product, so the
            // behaviour matches the two switches above.
            switch ((int)SonstigeKosten.Spezifisch)
            {
                case 0:
                    umgerechnetsonstigkosten = SonstigeKosten.Summe;
                    break;
                case 1:
                    umgerechnetsonstigkosten = SonstigeKosten.Summe * gesamtgeneratorleistung;
                    break;
                default:
                    umgerechnetsonstigkosten = SonstigeKosten.Summe * gesamtinvestionskosten;
                    break;
            }

            // Example: Betriebskosten 100 in mode 0, VerbrauchsgebundeneKosten 10 in mode 1 at
            // power 3.6 and SonstigeKosten 0 give 100 + 36 + 0 = 136.
            gesamtjaehrlichekosten = umgerechnetbetriebskosten + umgerechnetverbrauchsgebundenekosten + umgerechnetsonstigkosten;

            return gesamtjaehrlichekosten;
        }

        /// <summary>
        /// ////// Definition ERLÖSE
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtJaehrlicheErloese(double gesamtgeneratorleistung)
        {
            double umgerechneterlöse = 0.0f;
            // Other revenues use the same mode conversion as the cost groups: absolute, per unit
            // of power, or times the total investment for mode 2 and above.
            double gesamtinvestionskosten = GetGesamtInvestionskosten(gesamtgeneratorleistung);
            switch ((int)SonstigeErloese.Spezifisch)
            {
                case 0:
                    umgerechneterlöse = SonstigeErloese.Summe;
                    break;
                case 1:
                    umgerechneterlöse = SonstigeErloese.Summe * gesamtgeneratorleistung;
                    break;
                case 2:
                    umgerechneterlöse = SonstigeErloese.Summe * gesamtinvestionskosten;
                    break;
                default:
                    umgerechneterlöse = SonstigeErloese.Summe * gesamtinvestionskosten;
                    break;
            }

            return umgerechneterlöse;
        }

        /// <summary>
        /// Method GetGesamtFoerderungen
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtFoerderungen(double gesamtgeneratorleistung)
        {
            double umgerechnetefoerderungen = 0.0f;
            // Subsidies are converted the same way; Foerderungen in mode 2 with Summe 0.1 and an
            // investment of 5400 gives 540.
            double gesamtinvestionskosten = GetGesamtInvestionskosten(gesamtgeneratorleistung);
            switch ((int)Foerderungen.Spezifisch)
            {
                case 0:
                    umgerechnetefoerderungen = Foerderungen.Summe;
                    break;
                case 1:
                    umgerechnetefoerderungen = Foerderungen.Summe * gesamtgeneratorleistung;
                    break;
                case 2:
                    umgerechnetefoerderungen = Foerderungen.Summe * gesamtinvestionskosten;
                    break;
                default:
                    umgerechnetefoerderungen = Foerderungen.Summe * gesamtinvestionskosten;
                    break;
            }

            return umgerechnetefoerderungen;
        }

        /// <summary>
        /// Method GetGesamtEinmaligeZahlungen
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtEinmaligeZahlungen(double gesamtgeneratorleistung)
        {
            double umgerechneteeinmaligezahlungen = 0.0f;
            // One-off payments follow the identical conversion; mode 1 with Summe 200 at power 3.6
            // gives 720.
            double gesamtinvestionskosten = GetGesamtInvestionskosten(gesamtgeneratorleistung);
            switch ((int)EinmaligeZahlungen.Spezifisch)
            {
                case 0:
                    umgerechneteeinmaligezahlungen = EinmaligeZahlungen.Summe;
                    break;
                case 1:
                    umgerechneteeinmaligezahlungen = EinmaligeZahlungen.Summe * gesamtgeneratorleistung;
                    break;
                case 2:
                    umgerechneteeinmaligezahlungen = EinmaligeZahlungen.Summe * gesamtinvestionskosten;
                    break;
                default:
                    umgerechneteeinmaligezahlungen = EinmaligeZahlungen.Summe * gesamtinvestionskosten;
                    break;
            }
            return umgerechneteeinmaligezahlungen;
        }

        /// <summary>
        /// Method GetFremdkapitalAnteil
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetFremdkapitalAnteil(double gesamtgeneratorleistung)
        {
            // Returns 0 when no credit has a positive Fremdkapital, so GetGesamtfremdkapital only
            // runs when at least one credit carries debt.
            if (HatFremdkapital)
            {
                return GetGesamtfremdkapital(gesamtgeneratorleistung);
            }
            else
                return 0.0f;
        }

        /// <summary>
        /// Method GetGesamtfremdkapital
        /// </summary>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetGesamtfremdkapital(double gesamtgeneratorleistung)
        {
            // Starts from zero and adds one contribution per credit, so an empty list returns 0.
            double gesamtfremdkapital = 0.0f;
            double gesamtwert = 0.0f;                                                   //added to avoid error message "not initialised"
            foreach (CreditModel kredit in Kredite)
            {
                // Mode 0 turns the credit amount into its ratio to the total investment, e.g. 2700
                // / 5400 = 0.5; the investment is recomputed for each credit, and a zero
                // investment gives infinity or NaN. Any other mode adds Fremdkapital as stored.
                if (kredit.Fremdkapitalspezifisch == 0)
                {
                    gesamtwert = kredit.Fremdkapital / GetGesamtInvestionskosten(gesamtgeneratorleistung);
                }
                else
                {
                    gesamtwert = kredit.Fremdkapital;
                }
                gesamtfremdkapital += gesamtwert;
            }

            return gesamtfremdkapital;


        }

        /// <summary>
        /// Method GetEigenkapitalrendite
        /// </summary>
        /// <param name="gesamtkapitalrendite"></param>
        /// <param name="gesamtgeneratorleistung"></param>
        /// <returns></returns>
        public double GetEigenkapitalrendite(double gesamtkapitalrendite, double gesamtgeneratorleistung)
        {
            return 0;
        }
        /// <summary>
        /// Method GetKapitalwert
        /// </summary>
        /// <param name="internerZinsfuss"></param>
        /// <returns></returns>
        public double GetKapitalwert(double internerZinsfuss)
        {
            // Investment at the stored PVLeistung, subtracted undiscounted from the sum at the
            // end.
            double investitionenvector = GetGesamtInvestionskosten(PVLeistung);
            double kapitalwert = 0;
            double xn = 0;
            double kapitalzinsen = Kapitalzins;
            // Walks the period results already stored in Results.CashFlow; with no periods the
            // result is just the negative investment.
            for (int i = 0; i < Results.CashFlow.PeriodenErgebnisse.Count; i++)
            {
                // Periods whose feed-in remuneration is zero are skipped, since they would add
                // nothing to the sum.
                if (Results.CashFlow.PeriodenErgebnisse[i].Einspeiseverguetung != 0)
                {
                    // Period index i stands for year i + 1: the remuneration is compounded with
                    // Kapitalzins and discounted with the trial rate, e.g. 100 × 1.03 / 1.05 ≈
                    // 98.10 for the first year at Kapitalzins 0.03 and rate 0.05. A trial rate of
                    // -1 makes the divisor zero.
                    double xz = Math.Pow(1 + internerZinsfuss, i + 1);
                    double yz = Math.Pow(1 + kapitalzinsen, i + 1);
                    xn = Results.CashFlow.PeriodenErgebnisse[i].Einspeiseverguetung * yz / xz;

                    kapitalwert += xn;
                }
            }
            // With positive remunerations the result falls as internerZinsfuss rises, and it is
            // positive while the discounted sum exceeds the investment.
            return kapitalwert - investitionenvector;
        }

        /// <summary>
        /// Methode GetInternerZinsfuss
        /// </summary>
        /// <param name="zins1"></param>
        /// <param name="zins2"></param>
        /// <param name="kapitalwert1"></param>
        /// <param name="kapitalwert2"></param>
        /// <returns></returns>
        public double GetInternerZinsfuss(double zins1, double zins2, double kapitalwert1, double kapitalwert2)
        {
            // Linear interpolation between two trial rates and their net values: the result is
            // where the straight line through (zins1, kapitalwert1) and (zins2, kapitalwert2)
            // crosses zero.
            double i1 = zins1;
            double i2 = zins2;
            double ikm1 = kapitalwert1;
            double ikm2 = kapitalwert2;

            // Example: 0.04 with 100 and 0.06 with -100 give 0.04 - (100 / -200) × 0.02 = 0.05.
            // Equal net values make the divisor zero and yield infinity or NaN, and the result is
            // exact only if the net value is linear between the two rates.
            double i = i1 - (ikm1 / (ikm2 - ikm1)) * (i2 - i1);

            return i;
        
        }
    }

        #endregion 
        #endregion
}
