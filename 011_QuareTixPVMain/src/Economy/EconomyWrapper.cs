/*
 * Collects the figures of one economy calculation so they can be handed on in a single object:
 * cost, income, financing, depreciation and result values as VisibleText, plus images, a cash flow
 * table and the yearly payment series. The class has no logic of its own. Whatever fills it
 * assigns or mutates these properties, and whatever displays them reads them back. The constructor
 * gives each reference-typed property a fresh, non-null value, so readers can use any member
 * without a null check, even when the calculation leaves it unset.
 */
using System.Collections.Generic;
using System.Drawing;
using QuareTix.Common.Forms;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Economy
{
    /// <summary>
    /// The EconomyWrapper provides all values calculated for an economy calculation.
    /// </summary>
	public class EconomyWrapper
	{
		/// <summary>
		/// Each property gets its own new instance, so no two properties share a VisibleText or
		/// collection. Mutating one value never changes another, even in the same group.
		/// </summary>
		public EconomyWrapper() 
		{
			// Annual Summary
			NettoInvestitionskosten = new VisibleText();
			Foerderungen = new VisibleText();
			Betrachtungszeitraum = new VisibleText();
			SpezifischeKostenJaehrl = new VisibleText();
			BrennstoffkostenJaehrlNachInstallationDerAnlage = new VisibleText();
			EinsparungAnStromkosten = new VisibleText();
            Amortisationsdauer = new VisibleText();
			Mindestlaufzeit = new VisibleText();
			// Set explicitly to false, which is also the default for bool. Until a calculation
			// sets it, the loan term counts as not longer than the payback period.
			isKreditlaufzeitLaengerAlsAmortisationsdauer = false;
			KumulierterCashFlow = new VisibleText();
			InbetriebnahmeDerAnlage = new VisibleText();
			Kapitalzins = new VisibleText();
			Kapitalwert = new VisibleText();
			HatFremdkapital = false;
			Stromgestehungskosten = new VisibleText();
			EinspeiseverguetungImErstenJahr = new VisibleText();

			// Images
			Bilder = new Dictionary<Bitmap,string>();

			// Cash Flow Table
			CashFlowTable = new CashFlowObject();
			// The cash flow table object exists from the start but stays flagged as hidden.
			// Showing it depends on a caller setting CashFlowTableVisible to true.
			CashFlowTableVisible = false;
			// Starts as an empty list rather than null, so an unfilled result yields zero payments
			// instead of an exception when iterated.
			CashFlowZahlungsfolge = new List<double>();

			// Einnahmen und Ausgaben (linke Seite)
			SummeJaehrlicheKosten = new VisibleText();
			SummeSonstigeErlöseEinsparungen = new VisibleText();

			// Verzinsung
			Eigenkapitalrendite = new VisibleText();

			// Kapitalrückfluss
			JaehrlicheEinspeiseverguetung = new VisibleText();
			JaehrlicheEigenverbrauchsverguetung = new VisibleText();
			JaehrlicheErzeugungsverguetung = new VisibleText();
			JaehrlicheVerguetungAusDirektvermarktung = new VisibleText();
			SpezifischeEinspeiseverguetung = new VisibleText();
			SpezifischeEigenverbrauchsverguetung = new VisibleText();
			SpezifischeErzeugungssverguetung = new VisibleText();
			DauerDerEinspeiseverguetung = new VisibleText();

			// Finanzierung
			SolarElectricityMarketPrice = new VisibleText();
			Strombezugspreis = new VisibleText();
			StrompreisaenderungsFaktor = new VisibleText();
			UmsatzsteuerBerücksichtigen = new VisibleText();
			InvestitionskostenProJahr = new VisibleText();
			InvestitionskostenProKWp = new VisibleText();

			// Empty by default. A calculation without loans leaves no entries here, and consumers
			// must handle a count of zero.
			Kredite = new List<VisibleText>();

			// Finanzierung
			Steuersatz1 = new VisibleText();
			Abschreibungsdauer = new VisibleText();
			Abschreibungsart = new VisibleText();
			Abschreibungsrate = new VisibleText();
			Einmalzahlungen = new VisibleText();
			PreisaenderungsFaktorEinspeiseverguetung = new VisibleText();
			PreisaenderungsFaktorEigenverbrauchsverguetung = new VisibleText();
			PreisaenderungsFaktorGrundverguetung = new VisibleText();

            // EEG2009
            JaehrlicheEinspeiseverguetungResults = new VisibleText[] { };
		}

        /// <summary>
        /// Initialised to a zero-length array in the constructor. Arrays cannot grow, so adding
        /// results means assigning a whole new array.
        /// </summary>
        public VisibleText[] JaehrlicheEinspeiseverguetungResults { get; set; }

        public VisibleText JaehrlicheEinspeiseverguetung { get; set; }
		public VisibleText JaehrlicheEigenverbrauchsverguetung { get; set; }
		public VisibleText JaehrlicheErzeugungsverguetung { get; set; }
		public VisibleText JaehrlicheVerguetungAusDirektvermarktung { get; set; }
		public VisibleText SpezifischeEinspeiseverguetung { get; set; }
		public VisibleText SpezifischeEigenverbrauchsverguetung { get; set; }
		public VisibleText SpezifischeErzeugungssverguetung { get; set; }
		public VisibleText DauerDerEinspeiseverguetung { get; set; }
		public VisibleText Strombezugspreis { get; set; }
		public VisibleText StrompreisaenderungsFaktor { get; set; }
		public VisibleText Eigenkapitalrendite { get; set; }
		public VisibleText UmsatzsteuerBerücksichtigen { get; set; }
		public VisibleText InvestitionskostenProJahr { get; set; }
		public VisibleText InvestitionskostenProKWp { get; set; }
		public VisibleText SolarElectricityMarketPrice { get; set; }
		/// <summary>
		/// Holds one VisibleText per entry added by the caller. Its order and length are whatever
		/// that caller produces.
		/// </summary>
		public List<VisibleText> Kredite { get; set; }
		public VisibleText Steuersatz1 { get; set; }
		public VisibleText Abschreibungsdauer { get; set; }
		public VisibleText Abschreibungsart { get; set; }
		public VisibleText Abschreibungsrate { get; set; }


		// results
		public VisibleText SummeJaehrlicheKosten { get; set; }
		public VisibleText SummeSonstigeErlöseEinsparungen { get; set; }
		public VisibleText Amortisationsdauer { get; set; }
		/// <summary>
		/// Stays false unless the calculation sets it, since the constructor only writes the
		/// default.
		/// </summary>
		public bool isKreditlaufzeitLaengerAlsAmortisationsdauer { get; set; }
		public VisibleText Betrachtungszeitraum { get; set; }

		// Images
		public Dictionary<System.Drawing.Bitmap, string> Bilder { get; set; }

		// Cash Flow Table
		public CashFlowObject CashFlowTable { get; set; }

		/// <summary>
		/// Controls only the flag, not the contents. The table data in CashFlowTable is kept even
		/// while this is false.
		/// </summary>
		public bool CashFlowTableVisible { get; set; }

		// Zahlungsfolge
		public List<double> CashFlowZahlungsfolge { get; set; }

        // Einnahmen
        public VisibleText EinsparungAnStromkosten { get; set; }
		public VisibleText Foerderungen { get; set; }

		// results
		public VisibleText EinspeiseverguetungImErstenJahr { get; set; }
		
		public VisibleText SpezifischeKostenJaehrl { get; set; }

		// results
		public VisibleText InbetriebnahmeDerAnlage { get; set; }
		/// <summary>
		/// Like isKreditlaufzeitLaengerAlsAmortisationsdauer, this begins as false and only changes
		/// when a caller sets it.
		/// </summary>
		public bool HatFremdkapital { get; set; }
		public VisibleText Kapitalwert { get; set; }
		public VisibleText Kapitalzins { get; set; }
		/// <summary>
		/// Starts as an empty VisibleText like the other result values, so it can be read before
		/// any calculation has run.
		/// </summary>
		public VisibleText KumulierterCashFlow { get; set; }
		public VisibleText NettoInvestitionskosten { get; set; }
		public VisibleText Mindestlaufzeit { get; set; }
		public VisibleText Stromgestehungskosten { get; set; }
		public VisibleText BrennstoffkostenJaehrlNachInstallationDerAnlage { get; set; }
		public VisibleText Einmalzahlungen { get; set; }
		public VisibleText PreisaenderungsFaktorEinspeiseverguetung { get; set; }
		public VisibleText PreisaenderungsFaktorEigenverbrauchsverguetung { get; set; }
		public VisibleText PreisaenderungsFaktorGrundverguetung { get; set; }
	}
}
