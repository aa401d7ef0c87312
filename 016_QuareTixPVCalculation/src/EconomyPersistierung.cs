/*
 * Converts an economy calculation held in the EconomyModel property to and from XML files. Save
 * copies every input, result and model value into a PVEconomyExtended object as text, builds each
 * payment sequence with SaveAsZahlungsfolge, and serializes the object. Load deserializes the same
 * format, converts the text back into numbers and flags, and writes them into the existing
 * EconomyModel, using LoadPaymentSequence for the payment sequences. LoadOldEconomy reads the
 * older PVEconomy format and fills the parts that format lacks with fixed defaults or single
 * placeholder entries. EconomyModel must be set before any call. Only Save touches the directory
 * properties: it writes them into the file's configuration block, and neither load method reads
 * them back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Serialization;
using QuareTix.Common;
using QuareTix.PV.Contracts;
using System.IO;
using System.Xml;
using System.Xml.Serialization;


namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// Holds the model being persisted plus directory and file settings. The load methods change
    /// the assigned EconomyModel in place, so callers holding a reference to that model see the
    /// loaded values.
    /// </summary>
    public class EconomyPersistierung
    {
        #region Felder und Eigenschaften
        /// <summary>
        /// Gibt die Wirtschaftlichkeitsberechnung an
        /// </summary>
        public EconomyModel EconomyModel { get; set; }

        /// <summary>
        /// Eigenschaft, die das Datenbankverzeichnis enthält
        /// </summary>
        public string DBDir { get; set; }

        /// <summary>
        /// Eigenschaft, die das Root-Verzeichnis enthält
        /// </summary>
        public string RootDir { get; set; }

        /// <summary>
        /// Eigenschaft, die das Config-Verzeichnis enthält
        /// </summary>
        public string ConfigDir { get; set; }

        /// <summary>
        /// Eigenschaft, die den Dateinamen der .ini-Datei enthält
        /// </summary>
        public string IniFileName { get; set; }

        /// <summary>
        /// Eigenschaft, die das Projektverzeichnis enthält
        /// </summary>
        public string ProjectDir { get; set; }

        /// <summary>
        /// Eigenschaft, die das Temp-Verzeichnis enthält
        /// </summary>
        public string TempDir { get; set; }

        /// <summary>
        /// Gibt den Dateinamen der Hilfedatei an
        /// </summary>
        public string Helpfile { get; set; }
        #endregion

        #region Persistierung
        /// <summary>
        /// Sichert die Wirtschaftlichkeitsberechnung
        /// </summary>
        /// <param name="fileName">Der Dateiname in den gespeichert werden soll</param>
        public void Save(string fileName)
        {
            // Builds a fresh serialization tree on each call, so nothing from an earlier save or
            // load carries over into the written file.
            PVEconomyExtended persistierung = new PVEconomyExtended();
            persistierung.Configuration = new PVEconomyExtendedConfiguration();
            persistierung.Input = new PVEconomyExtendedInput();
            persistierung.Results = new PVEconomyExtendedResults();

            // The configuration block is filled only from this object's own properties, not from
            // the model; Load never reads this block back.
            persistierung.Configuration.ConfigDir = this.ConfigDir;
            persistierung.Configuration.DBDir = this.DBDir;
            persistierung.Configuration.RootDir = this.RootDir;
            persistierung.Configuration.IniFileName = this.IniFileName;
            persistierung.Configuration.ProjectDir = this.ProjectDir;
            persistierung.Configuration.TempDir = this.TempDir;
            persistierung.Configuration.Helpfile = this.Helpfile;

            // Monthly savings are written as a string array, one entry per element of the model's
            // list.
            var einsparungen = new List<string>();
            foreach (var item in this.EconomyModel.MonatlicheEinsparungen)
            {
                var value = Convert.ToDouble(item);
                einsparungen.Add(value.ToInvString());
                // The array is rebuilt after each element, and the last pass leaves the complete
                // list; 12 values give a 12-element array. For an empty list the loop body never
                // runs, so Input.MonatlicheEinsparungen is not assigned here.
                persistierung.Input.MonatlicheEinsparungen = einsparungen.ToArray();
            }

            // Monthly feed-in compensation follows the same pattern as the savings above,
            // including leaving the array unassigned when the model's list is empty.
            var verguetung = new List<string>();
            foreach (var item in this.EconomyModel.MonatlicheVerguetung)
            {
                var value = Convert.ToDouble(item);
                verguetung.Add(value.ToInvString());
                persistierung.Input.MonatlicheVerguetung = verguetung.ToArray();
            }

            persistierung.Input.PVLeistung = this.EconomyModel.PVLeistung.ToInvString();
            persistierung.Input.ErzeugterStrom = this.EconomyModel.ErzeugterStrom.ToInvString();
            persistierung.Input.Bruttoangaben = this.EconomyModel.Bruttoangaben.ToInvString();
            persistierung.Input.Kapitalzins = this.EconomyModel.Kapitalzins.ToInvString();
            persistierung.Input.Betrachtungszeitraum = this.EconomyModel.Betrachtungszeitraum.ToInvString();
            // The commissioning value is written under the element name Inbetriebnahme, not under
            // the model's property name; Load reads it back only when that element is present.
            persistierung.Input.Inbetriebnahme = this.EconomyModel.DatumDerInbetriebnahme.ToInvString();
            // All seven payment sequences share one conversion helper, so a change to the sequence
            // format in SaveAsZahlungsfolge affects each of them and must be mirrored in
            // LoadPaymentSequence.
            persistierung.Input.Investitionen = this.SaveAsZahlungsfolge(this.EconomyModel.Investitionen);
            persistierung.Input.EinmaligeZahlungen = this.SaveAsZahlungsfolge(this.EconomyModel.EinmaligeZahlungen);
            persistierung.Input.Foerderungen = this.SaveAsZahlungsfolge(this.EconomyModel.Foerderungen);
            persistierung.Input.Betriebskosten = this.SaveAsZahlungsfolge(this.EconomyModel.Betriebskosten);
            persistierung.Input.VerbrauchsgebundeneKosten = this.SaveAsZahlungsfolge(this.EconomyModel.VerbrauchsgebundeneKosten);
            persistierung.Input.SonstigeKosten = this.SaveAsZahlungsfolge(this.EconomyModel.SonstigeKosten);
            persistierung.Input.SonstigeErloese = this.SaveAsZahlungsfolge(this.EconomyModel.SonstigeErloese);

            // The credit array is sized to the model's credit count, so every credit gets exactly
            // one slot; zero credits give an empty array rather than no array.
            persistierung.Input.Kredite = new PVEconomyExtendedInputKredit[this.EconomyModel.Kredite.Count];

            // Each slot is filled by index, which keeps the credits in the same order as in the
            // model; Load adds them back in array order.
            for (int i = 0; i < this.EconomyModel.Kredite.Count; i++)
            {
                persistierung.Input.Kredite[i] = new PVEconomyExtendedInputKredit();
                persistierung.Input.Kredite[i].Anlaufjahre = this.EconomyModel.Kredite[i].Anlaufjahre.ToInvString();
                persistierung.Input.Kredite[i].AnnuitaetenKredit = this.EconomyModel.Kredite[i].AnnuitaetenKredit.ToInvString();
                persistierung.Input.Kredite[i].Auszahlungsrate = this.EconomyModel.Kredite[i].Auszahlungsrate.ToInvString();
                persistierung.Input.Kredite[i].Fremdkapital = this.EconomyModel.Kredite[i].Fremdkapital.ToInvString();
                persistierung.Input.Kredite[i].Fremdkapitalspezifisch = this.EconomyModel.Kredite[i].Fremdkapitalspezifisch.ToInvString();
                persistierung.Input.Kredite[i].KreditLaufzeit = this.EconomyModel.Kredite[i].KreditLaufzeit.ToInvString();
                // The credit name is the only credit field stored without conversion, since it is
                // already text.
                persistierung.Input.Kredite[i].Kreditname = this.EconomyModel.Kredite[i].Kreditname;
                persistierung.Input.Kredite[i].Kreditzins = this.EconomyModel.Kredite[i].Kreditzins.ToInvString();
                persistierung.Input.Kredite[i].Tilgungsfrist = this.EconomyModel.Kredite[i].Tilgungsfrist.ToInvString();
            }

            // The tax block is always created and written, whether or not taxes are switched on;
            // Load uses the stored Steuernberuecksichtigen flag to decide whether to keep the
            // depreciation rate.
            persistierung.Input.Steuern = new PVEconomyExtendedInputSteuern();
            persistierung.Input.Steuern.Grenzsteuersatz1 = this.EconomyModel.Steuern.Grenzsteuersatz1.ToInvString();
            persistierung.Input.Steuern.Grenzsteuersatz2 = this.EconomyModel.Steuern.Grenzsteuersatz2.ToInvString();
            persistierung.Input.Steuern.Steuernberuecksichtigen = this.EconomyModel.Steuern.Steuernberuecksichtigen.ToInvString();
            persistierung.Input.Steuern.SteuersatzAenderungszeitpunkt = this.EconomyModel.Steuern.SteuersatzAenderungszeitpunkt.ToInvString();
            persistierung.Input.Steuern.Umsatzsteuerbefreiung = this.EconomyModel.Steuern.Umsatzsteuerbefreiung.ToInvString();
            persistierung.Input.Steuern.Umsatzsteuersatz = this.EconomyModel.Steuern.Umsatzsteuersatz.ToInvString();
            persistierung.Input.Steuern.ZweiterSteuersatz = this.EconomyModel.Steuern.ZweiterSteuersatz.ToInvString();

            persistierung.Input.Abschreibung = new PVEconomyExtendedInputAbschreibung();
            persistierung.Input.Abschreibung.Abschreibungsart = this.EconomyModel.Abschreibung.Abschreibungsart.ToInvString();
            persistierung.Input.Abschreibung.Abschreibungsdauer = this.EconomyModel.Abschreibung.Abschreibungsdauer.ToInvString();
            persistierung.Input.Abschreibung.Abschreibungsrate = this.EconomyModel.Abschreibung.Abschreibungsrate.ToInvString();

            // Results are taken from the model's last calculation as they stand; Save does not
            // recalculate anything, so stale results are written unchanged.
            persistierung.Results = new PVEconomyExtendedResults();
            persistierung.Results.Kapitalwert = this.EconomyModel.Results.Kapitalwert.ToInvString();
            persistierung.Results.Amortisationszeit = this.EconomyModel.Results.Amortisationszeit.ToInvString();
            persistierung.Results.Mindestlaufzeit = this.EconomyModel.Results.Mindestlaufzeit.ToInvString();
            persistierung.Results.Rendite = this.EconomyModel.Results.Rendite.ToInvString();
            persistierung.Results.Stromgestehungskosten = this.EconomyModel.Results.Stromgestehungskosten.ToInvString();

            // Totals over the whole period are stored in a separate CashFlow block next to the
            // headline results.
            persistierung.Results.CashFlow = new PVEconomyExtendedResultsCashFlow();
            persistierung.Results.CashFlow.EigenfinanzierungGesamt = this.EconomyModel.Results.CashFlow.EigenfinanzierungGesamt.ToInvString();
            persistierung.Results.CashFlow.EinspeiseverguetungGesamt = this.EconomyModel.Results.CashFlow.EinspeiseverguetungGesamt.ToInvString();
            // The model property EinsparungGesamt is written to the file field EinsparungenGesamt;
            // Load maps the same pair in reverse, so renaming either side requires changing both
            // methods.
            persistierung.Results.CashFlow.EinsparungenGesamt = this.EconomyModel.Results.CashFlow.EinsparungGesamt.ToInvString();
            persistierung.Results.CashFlow.AbschreibungenGesamt = this.EconomyModel.Results.CashFlow.AbschreibungenGesamt.ToInvString();
            persistierung.Results.CashFlow.SummeInvestitionenGesamt = this.EconomyModel.Results.CashFlow.SummeInvestitionenGesamt.ToInvString();
            persistierung.Results.CashFlow.SummeFoerderungenGesamt = this.EconomyModel.Results.CashFlow.SummeFoerderungenGesamt.ToInvString();
            persistierung.Results.CashFlow.SummeKreditzahlungenGesamt = this.EconomyModel.Results.CashFlow.SummeKreditzahlungenGesamt.ToInvString();
            persistierung.Results.CashFlow.SummeKreditzinsenGesamt = this.EconomyModel.Results.CashFlow.SummeKreditzinsenGesamt.ToInvString();
            persistierung.Results.CashFlow.ErgebnisVorSteuernGesamt = this.EconomyModel.Results.CashFlow.ErgebnisVorSteuernGesamt.ToInvString();
            persistierung.Results.CashFlow.SteuererstattungGesamt = this.EconomyModel.Results.CashFlow.SteuererstattungGesamt.ToInvString();
            persistierung.Results.CashFlow.ErgebnisNachSteuernGesamt = this.EconomyModel.Results.CashFlow.ErgebnisNachSteuernGesamt.ToInvString();
            persistierung.Results.CashFlow.CashFlowNachSteuernGesamt = this.EconomyModel.Results.CashFlow.CashFlowNachSteuernGesamt.ToInvString();
            persistierung.Results.CashFlow.ZahlungsfolgenVerzinsung = this.EconomyModel.Results.CashFlow.ZahlungsfolgenVerzinsung.ToInvString();

            // One serialized entry is created per period result, in list order, so the array
            // length equals the model's period count.
            persistierung.Results.CashFlow.PeriodenErgebnisse = new PVEconomyExtendedResultsCashFlowPeriodenErgebnisse[this.EconomyModel.Results.CashFlow.PeriodenErgebnisse.Count];

            for (int i = 0; i < this.EconomyModel.Results.CashFlow.PeriodenErgebnisse.Count; i++)
            {
                persistierung.Results.CashFlow.PeriodenErgebnisse[i] = new PVEconomyExtendedResultsCashFlowPeriodenErgebnisse();
                // The period number is written, but Load ignores it and numbers the periods from
                // their array position.
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Periode = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Periode.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Eigenfinanzierung = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Eigenfinanzierung.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Betriebskosten = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Betriebskosten.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Verbrauchskosten = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Verbrauchskosten.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].SonstigeKosten = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].SonstigeKosten.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Einmalzahlungen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Einmalzahlungen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].SonstErloeseEinsparungen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].SonstErloeseEinsparungen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Einspeiseverguetung = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Einspeiseverguetung.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Einsparung = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Einsparung.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Abschreibungen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Abschreibungen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeInvestitionen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].SummeInvestitionen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeFoerderungen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].SummeFoerderungen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeKreditzahlungen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].SummeKreditzahlungen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeKreditzinsen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].SummeKreditzinsen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].ErgebnisVorSteuern = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].ErgebnisVorSteuern.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].Steuererstattung = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].Steuererstattung.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].AusstehendeKreditzahlungen = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].AusstehendeKreditzahlungen.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].ErgebnisNachSteuern = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].ErgebnisNachSteuern.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].CashFlowNachSteuern = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].CashFlowNachSteuern.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlow = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlow.ToInvString();
                persistierung.Results.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlowOhneKredite = this.EconomyModel.Results.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlowOhneKredite.ToInvString();
            }

            // Price development factors and the market price go into a separate Model block, which
            // both load methods check for null before reading.
            persistierung.Model = new PVEconomyExtendedModel();
            persistierung.Model.SolarElectricityMarketPrice = this.EconomyModel.SolarElectricityMarketPrice.ToInvString();
            persistierung.Model.StrompreisaenderungsFaktor = this.EconomyModel.StrompreisaenderungsFaktor.ToInvString();
            persistierung.Model.PreisaenderungsFaktorEinspeiseverguetung = this.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung.ToInvString();
            persistierung.Model.PreisaenderungsFaktorEigenverbrauchsverguetung = this.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung.ToInvString();
            persistierung.Model.PreisaenderungsFaktorGrundverguetung = this.EconomyModel.PreisaenderungsFaktorGrundverguetung.ToInvString();
            // The flag is stored as text; Load only overwrites the model's value when the element
            // exists in the file, so files without it keep the model's current setting.
            persistierung.Model.SetTariffGueltigkeitAsInebtriebnahmeDatum = this.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum.ToInvString();

            // StreamWriter creates the file or truncates an existing one, and disposing it at the
            // end of the using block flushes the XML to disk.
            using (var textwriter = new StreamWriter(fileName))
            {
                // The serializer is built for PVEconomyExtended, the same root type Load
                // deserializes, so both methods always agree on the element layout.
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(PVEconomyExtended));
                xmlSerializer.Serialize(textwriter, persistierung);
            }
        }

        /// <summary>
        /// Ladefunktion für die erweiterte Wirtschaftlichkeitsdatei
        /// </summary>
        /// <param name="fileName">Der Dateiname aus dem geladen werden soll</param>
        public PVEconomyExtended Load(string fileName)
        {
            // Reads an extended economy file into the existing EconomyModel and also returns the
            // raw deserialized object. Any section missing from the file (Input, Results, Model)
            // leaves the matching parts of the model as they were.
            PVEconomyExtended persistierung = new PVEconomyExtended();
            // DTD processing is prohibited and no resolver is set, so a document containing a DTD
            // makes reading throw an XmlException and no external resources are fetched while
            // parsing.
            using (var textreader = new StreamReader(fileName))
            using (var xmlReader = XmlReader.Create(textreader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
            {
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(PVEconomyExtended));
                // Deserialize throws InvalidOperationException when the XML does not fit
                // PVEconomyExtended; the as-cast yields null only if the result has another type.
                persistierung = xmlSerializer.Deserialize(xmlReader) as PVEconomyExtended;
            }

            // The whole input section is read only when the file has an Input element; without it
            // the model keeps its previous inputs.
            if (persistierung.Input != null)
            {
                // A null or empty savings array leaves the model's existing list in place, because
                // the list is only assigned from inside the loop.
                var einsparungen = new List<double>();
                if (persistierung.Input.MonatlicheEinsparungen != null)
                {
                    foreach (var item in persistierung.Input.MonatlicheEinsparungen)
                    {
                        einsparungen.Add(item.ToDouble());
                        // The assignment repeats for each item but always hands over the same list
                        // instance, so after the loop the model holds all values, e.g. 12 stored
                        // strings become 12 doubles.
                        this.EconomyModel.MonatlicheEinsparungen = einsparungen;
                    }
                }

                var verguetung = new List<double>();
                if (persistierung.Input.MonatlicheVerguetung != null)
                {
                    foreach (var item in persistierung.Input.MonatlicheVerguetung)
                    {
                        verguetung.Add(item.ToDouble());
                        this.EconomyModel.MonatlicheVerguetung = verguetung;
                    }
                }

                // Scalar inputs are converted back with the same extension helpers that match how
                // Save wrote them; Bruttoangaben is the only boolean among them.
                this.EconomyModel.PVLeistung                           = persistierung.Input.PVLeistung.ToDouble();
                this.EconomyModel.ErzeugterStrom                       = persistierung.Input.ErzeugterStrom.ToDouble();
                this.EconomyModel.Bruttoangaben                        = persistierung.Input.Bruttoangaben.ToBool();
                this.EconomyModel.Kapitalzins                          = persistierung.Input.Kapitalzins.ToDouble();
                this.EconomyModel.Betrachtungszeitraum                 = persistierung.Input.Betrachtungszeitraum.ToDouble();
                // Files without a commissioning element keep the model's current value instead of
                // resetting it.
                if (persistierung.Input.Inbetriebnahme != null)
                {
                    this.EconomyModel.DatumDerInbetriebnahme           = persistierung.Input.Inbetriebnahme.ToDouble();
                }
                // LoadPaymentSequence returns a fresh sequence even for a missing element, so each
                // of these seven model properties is replaced on every load, never left null by
                // this code.
                this.EconomyModel.Investitionen                        = this.LoadPaymentSequence(persistierung.Input.Investitionen);
                this.EconomyModel.EinmaligeZahlungen                   = this.LoadPaymentSequence(persistierung.Input.EinmaligeZahlungen);
                this.EconomyModel.Foerderungen                         = this.LoadPaymentSequence(persistierung.Input.Foerderungen);
                this.EconomyModel.Betriebskosten                       = this.LoadPaymentSequence(persistierung.Input.Betriebskosten);
                this.EconomyModel.VerbrauchsgebundeneKosten            = this.LoadPaymentSequence(persistierung.Input.VerbrauchsgebundeneKosten);
                this.EconomyModel.SonstigeKosten                       = this.LoadPaymentSequence(persistierung.Input.SonstigeKosten);
                this.EconomyModel.SonstigeErloese                      = this.LoadPaymentSequence(persistierung.Input.SonstigeErloese);
                // The credit list is replaced rather than appended to, so credits from an earlier
                // load or from the model's prior state do not survive.
                this.EconomyModel.Kredite                              = new List<CreditModel>();

                // Credits are added in stored order; the loop reads Input.Kredite without a null
                // check, so it expects the file to contain the credit array.
                for (int i = 0; i < persistierung.Input.Kredite.Length; i++)
                {
                    CreditModel kredit = new CreditModel();
                    kredit.Anlaufjahre                                     = persistierung.Input.Kredite[i].Anlaufjahre.ToDouble();
                    kredit.AnnuitaetenKredit                               = persistierung.Input.Kredite[i].AnnuitaetenKredit.ToBool();
                    kredit.Auszahlungsrate                                 = persistierung.Input.Kredite[i].Auszahlungsrate.ToDouble();
                    kredit.Fremdkapital                                    = persistierung.Input.Kredite[i].Fremdkapital.ToDouble();
                    kredit.Fremdkapitalspezifisch                          = persistierung.Input.Kredite[i].Fremdkapitalspezifisch.ToDouble();
                    kredit.KreditLaufzeit                                  = persistierung.Input.Kredite[i].KreditLaufzeit.ToDouble();
                    kredit.Kreditname                                      = persistierung.Input.Kredite[i].Kreditname;
                    kredit.Kreditzins                                      = persistierung.Input.Kredite[i].Kreditzins.ToDouble();
                    kredit.Tilgungsfrist                                   = persistierung.Input.Kredite[i].Tilgungsfrist.ToDouble();
                    this.EconomyModel.Kredite.Add(kredit);
                }

                // New tax and depreciation objects replace the model's ones, so any of their
                // properties not assigned below are left at the new objects' defaults.
                this.EconomyModel.Steuern                              = new Taxes();
                this.EconomyModel.Steuern.Grenzsteuersatz1             = persistierung.Input.Steuern.Grenzsteuersatz1.ToDouble();
                this.EconomyModel.Steuern.Grenzsteuersatz2             = persistierung.Input.Steuern.Grenzsteuersatz2.ToDouble();
                this.EconomyModel.Steuern.Steuernberuecksichtigen      = persistierung.Input.Steuern.Steuernberuecksichtigen.ToBool();
                this.EconomyModel.Steuern.SteuersatzAenderungszeitpunkt= persistierung.Input.Steuern.SteuersatzAenderungszeitpunkt.ToDouble();
                this.EconomyModel.Steuern.Umsatzsteuerbefreiung        = persistierung.Input.Steuern.Umsatzsteuerbefreiung.ToBool();
                this.EconomyModel.Steuern.Umsatzsteuersatz             = persistierung.Input.Steuern.Umsatzsteuersatz.ToDouble();
                this.EconomyModel.Steuern.ZweiterSteuersatz            = persistierung.Input.Steuern.ZweiterSteuersatz.ToBool();

                this.EconomyModel.Abschreibung                         = new Depreciation();
                // The depreciation type is restored as an integer, while the other depreciation
                // values are doubles.
                this.EconomyModel.Abschreibung.Abschreibungsart        = persistierung.Input.Abschreibung.Abschreibungsart.ToInt();
                this.EconomyModel.Abschreibung.Abschreibungsdauer      = persistierung.Input.Abschreibung.Abschreibungsdauer.ToDouble();
                // The rate is kept only when the stored tax flag converts to true; otherwise it
                // becomes 0 whatever was saved, e.g. a saved rate of 5 with taxes switched off
                // loads as 0.
                this.EconomyModel.Abschreibung.Abschreibungsrate       = persistierung.Input.Steuern.Steuernberuecksichtigen.ToBool() ? persistierung.Input.Abschreibung.Abschreibungsrate.ToDouble() : 0;
            }

            // Results are read only when the file has a Results element; otherwise the model keeps
            // its previous results object.
            if (persistierung.Results != null)
            {
                this.EconomyModel.Results                              = new EconomyResults();
                this.EconomyModel.Results.Kapitalwert                  = persistierung.Results.Kapitalwert.ToDouble();
                this.EconomyModel.Results.Amortisationszeit            = persistierung.Results.Amortisationszeit.ToDouble();
                this.EconomyModel.Results.Mindestlaufzeit              = persistierung.Results.Mindestlaufzeit.ToDouble();
                this.EconomyModel.Results.Rendite                      = persistierung.Results.Rendite.ToDouble();
                this.EconomyModel.Results.Stromgestehungskosten        = persistierung.Results.Stromgestehungskosten.ToDouble();

                // A new CashFlow is attached even when the file has no CashFlow block, so in that
                // case the model ends up with default totals and no period list from this code.
                this.EconomyModel.Results.CashFlow                     = new CashFlow();

                if (persistierung.Results.CashFlow != null)
                {
                    this.EconomyModel.Results.CashFlow.EigenfinanzierungGesamt       = persistierung.Results.CashFlow.EigenfinanzierungGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.EinspeiseverguetungGesamt     = persistierung.Results.CashFlow.EinspeiseverguetungGesamt.ToDouble();
                    // The file field EinsparungenGesamt feeds the model property EinsparungGesamt,
                    // the reverse of the mapping in Save.
                    this.EconomyModel.Results.CashFlow.EinsparungGesamt              = persistierung.Results.CashFlow.EinsparungenGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.AbschreibungenGesamt          = persistierung.Results.CashFlow.AbschreibungenGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.SummeInvestitionenGesamt      = persistierung.Results.CashFlow.SummeInvestitionenGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.SummeFoerderungenGesamt       = persistierung.Results.CashFlow.SummeFoerderungenGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.SummeKreditzahlungenGesamt    = persistierung.Results.CashFlow.SummeKreditzahlungenGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.SummeKreditzinsenGesamt       = persistierung.Results.CashFlow.SummeKreditzinsenGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.ErgebnisVorSteuernGesamt      = persistierung.Results.CashFlow.ErgebnisVorSteuernGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.SteuererstattungGesamt        = persistierung.Results.CashFlow.SteuererstattungGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.ErgebnisNachSteuernGesamt     = persistierung.Results.CashFlow.ErgebnisNachSteuernGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.CashFlowNachSteuernGesamt     = persistierung.Results.CashFlow.CashFlowNachSteuernGesamt.ToDouble();
                    this.EconomyModel.Results.CashFlow.ZahlungsfolgenVerzinsung      = persistierung.Results.CashFlow.ZahlungsfolgenVerzinsung.ToDouble();
                    // The period list is created before the null check, so a CashFlow block
                    // without periods still yields an empty list rather than none.
                    this.EconomyModel.Results.CashFlow.PeriodenErgebnisse            = new List<PeriodResults>();

                    if (persistierung.Results.CashFlow.PeriodenErgebnisse != null)
                    {
                        for (int i = 0; i < persistierung.Results.CashFlow.PeriodenErgebnisse.Length; i++)
                        {
                            PeriodResults periode = new PeriodResults();
                            // Period numbers are regenerated from the array position rather than
                            // read: the third stored entry (i = 2) becomes period 3, so Periode
                            // values in the file have no effect.
                            periode.Periode = (i + 1).ToDouble();
                            periode.Eigenfinanzierung = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Eigenfinanzierung.ToDouble();
                            periode.Betriebskosten = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Betriebskosten.ToDouble();
                            periode.Verbrauchskosten = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Verbrauchskosten.ToDouble();
                            periode.SonstigeKosten = persistierung.Results.CashFlow.PeriodenErgebnisse[i].SonstigeKosten.ToDouble();
                            periode.Einmalzahlungen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Einmalzahlungen.ToDouble();
                            periode.SonstErloeseEinsparungen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].SonstErloeseEinsparungen.ToDouble();
                            periode.Einspeiseverguetung = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Einspeiseverguetung.ToDouble();
                            periode.Einsparung = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Einsparung.ToDouble();
                            periode.Abschreibungen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Abschreibungen.ToDouble();
                            periode.SummeInvestitionen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeInvestitionen.ToDouble();
                            periode.SummeFoerderungen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeFoerderungen.ToDouble();
                            periode.SummeKreditzahlungen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeKreditzahlungen.ToDouble();
                            periode.SummeKreditzinsen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].SummeKreditzinsen.ToDouble();
                            periode.ErgebnisVorSteuern = persistierung.Results.CashFlow.PeriodenErgebnisse[i].ErgebnisVorSteuern.ToDouble();
                            periode.Steuererstattung = persistierung.Results.CashFlow.PeriodenErgebnisse[i].Steuererstattung.ToDouble();
                            periode.AusstehendeKreditzahlungen = persistierung.Results.CashFlow.PeriodenErgebnisse[i].AusstehendeKreditzahlungen.ToDouble();
                            periode.ErgebnisNachSteuern = persistierung.Results.CashFlow.PeriodenErgebnisse[i].ErgebnisNachSteuern.ToDouble();
                            periode.CashFlowNachSteuern = persistierung.Results.CashFlow.PeriodenErgebnisse[i].CashFlowNachSteuern.ToDouble();
                            periode.KumulierterCashFlow = persistierung.Results.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlow.ToDouble();
                            periode.KumulierterCashFlowOhneKredite = persistierung.Results.CashFlow.PeriodenErgebnisse[i].KumulierterCashFlowOhneKredite.ToDouble();
                            // Periods are appended in file order, so their positions in the list
                            // match the numbers assigned above.
                            this.EconomyModel.Results.CashFlow.PeriodenErgebnisse.Add(periode);
                        }
                    }
                }
            }

            // The Model block is optional; without it the market price and all price factors keep
            // their current values.
            if (persistierung.Model != null)
            { 
                this.EconomyModel.SolarElectricityMarketPrice                   = persistierung.Model.SolarElectricityMarketPrice.ToDouble();
                this.EconomyModel.StrompreisaenderungsFaktor                    = persistierung.Model.StrompreisaenderungsFaktor.ToDouble();
                this.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung      = persistierung.Model.PreisaenderungsFaktorEinspeiseverguetung.ToDouble();
                this.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung= persistierung.Model.PreisaenderungsFaktorEigenverbrauchsverguetung.ToDouble();
                this.EconomyModel.PreisaenderungsFaktorGrundverguetung          = persistierung.Model.PreisaenderungsFaktorGrundverguetung.ToDouble();
                // The tariff flag is only taken when the element exists, so files that lack it
                // keep the model's current setting.
                if(persistierung.Model.SetTariffGueltigkeitAsInebtriebnahmeDatum != null)
                {
                    this.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum         = persistierung.Model.SetTariffGueltigkeitAsInebtriebnahmeDatum.ToBool();
                }
            }
            // The caller receives the deserialized object as read, including its Configuration
            // block, which this method does not apply anywhere.
            return persistierung;
        }

        /// <summary>
        /// Ladefunktion für alte Wirtschatlichkeitsdateien
        /// </summary>
        /// <param name="fileName">Der Dateiname aus dem geladen werden soll</param>
        public PVEconomy LoadOldEconomy(string fileName)
        {
            // Reads the older PVEconomy format into the existing EconomyModel. That format has one
            // value per cost group and one credit, so the method builds single-entry sequences and
            // lists from them and sets the remaining fields to fixed defaults.
            PVEconomy persistierung = new PVEconomy();
            using (var textreader = new StreamReader(fileName))
            using (var xmlReader = XmlReader.Create(textreader, new XmlReaderSettings { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null }))
            {
                XmlSerializer xmlSerializer = new XmlSerializer(typeof(PVEconomy));
                persistierung = xmlSerializer.Deserialize(xmlReader) as PVEconomy;
            }
            #region Input

            // All input mapping depends on the Input element; without it the model keeps its
            // previous inputs entirely.
            if (persistierung.Input != null)
            {
                var einsparungen = new List<double>();
                einsparungen.Clear();
                // Both monthly arrays are iterated without a null check, so when Input exists the
                // old file must contain them; an empty array leaves the model's list unchanged.
                foreach (var item in persistierung.Input.MonatlicheEinsparungen)
                {
                    einsparungen.Add(item.ToDouble());
                    this.EconomyModel.MonatlicheEinsparungen              = einsparungen;
                }

                // A new list is assigned to the same variable so the compensation values do not
                // mix with the savings values already handed to the model.
                einsparungen = new List<double>();
                foreach (var item in persistierung.Input.MonatlicheVerguetung)
                {
                    einsparungen.Add(item.ToDouble());
                    this.EconomyModel.MonatlicheVerguetung = einsparungen;
                }
                
                this.EconomyModel.PVLeistung                          = persistierung.Input.PVLeistung.ToDouble();
                // The old format's StromEinspeisungHT value becomes the model's ErzeugterStrom.
                this.EconomyModel.ErzeugterStrom                      = persistierung.Input.StromEinspeisungHT.ToDouble();
                this.EconomyModel.Bruttoangaben                       = persistierung.Input.Bruttoangaben.ToBool();
                this.EconomyModel.Kapitalzins                         = persistierung.Input.Kapitalzins.ToDouble();
                this.EconomyModel.Betrachtungszeitraum                = persistierung.Input.Betrachtungszeitraum.ToDouble();
                // Investment costs become a non-detailed sequence whose total and single position
                // both carry the stored cost value, e.g. a stored 10000 gives Summe 10000 and one
                // position of 10000 with an empty name and factor 0.
                this.EconomyModel.Investitionen                       = new PaymentSequence();
                this.EconomyModel.Investitionen.DetaillierteEingabe   = false;
                this.EconomyModel.Investitionen.Summe                 = persistierung.Input.Investitionskosten.ToDouble();
                this.EconomyModel.Investitionen.Spezifisch            = Convert.ToInt32(persistierung.Input.Investitionskostenspezifisch);
                this.EconomyModel.Investitionen.Positionen.Add            (new PaymentPosition()
                {
                    Betrag                                            = persistierung.Input.Investitionskosten.ToDouble(),
                    Positionsname                                     = string.Empty,
                    Preisaenderungsfaktor                             = 0
                });

                // One-off payments get one default position, so the sequence is never empty after
                // loading an old file.
                this.EconomyModel.EinmaligeZahlungen                  = new PaymentSequence();
                this.EconomyModel.EinmaligeZahlungen.Positionen.Add       (new PaymentPosition());
                // Subsidies are built the same way as investments: a non-detailed total mirrored
                // by one unnamed position with factor 0.
                this.EconomyModel.Foerderungen                        = new PaymentSequence();
                this.EconomyModel.Foerderungen.DetaillierteEingabe    = false;
                this.EconomyModel.Foerderungen.Summe                  = persistierung.Input.Foerderungen.ToDouble();
                this.EconomyModel.Foerderungen.Spezifisch             = Convert.ToInt32(persistierung.Input.Foerderungenspezifisch);
                this.EconomyModel.Foerderungen.Positionen.Add             (new PaymentPosition()
                {
                    Betrag                                            = persistierung.Input.Foerderungen.ToDouble(),
                    Positionsname                                     = string.Empty,
                    Preisaenderungsfaktor                             = 0
                });

                this.EconomyModel.Betriebskosten                      = new PaymentSequence();
                this.EconomyModel.Betriebskosten.DetaillierteEingabe  = false;
                this.EconomyModel.Betriebskosten.Summe                = persistierung.Input.Betriebskosten.ToDouble();
                this.EconomyModel.Betriebskosten.Spezifisch           = persistierung.Input.Betriebskostenspezifisch.ToDouble();
                this.EconomyModel.Betriebskosten.Positionen.Add           (new PaymentPosition()
                {
                    Betrag                                            = persistierung.Input.Betriebskosten.ToDouble(),
                    Positionsname                                     = string.Empty,
                    Preisaenderungsfaktor                             = 0
                });

                // Consumption-linked costs, other costs and other revenues get a single default
                // position each, like the one-off payments above.
                this.EconomyModel.VerbrauchsgebundeneKosten           = new PaymentSequence();
                this.EconomyModel.VerbrauchsgebundeneKosten.Positionen.Add(new PaymentPosition());
                this.EconomyModel.SonstigeKosten                      = new PaymentSequence();
                this.EconomyModel.SonstigeKosten.Positionen.Add           (new PaymentPosition());
                this.EconomyModel.SonstigeErloese                     = new PaymentSequence();
                this.EconomyModel.SonstigeErloese.Positionen.Add          (new PaymentPosition());

                // The old file's credit fields are gathered into exactly one credit;
                // Fremdkapitalspezifisch is fixed at 0.
                CreditModel kredit                                    = new CreditModel();
                kredit.Anlaufjahre                                    = persistierung.Input.anlaufjahre.ToDouble();
                kredit.AnnuitaetenKredit                              = persistierung.Input.AnnuitaetenKredit;
                kredit.Auszahlungsrate                                = persistierung.Input.Auszahlungsrate.ToDouble();
                kredit.Fremdkapital                                   = persistierung.Input.Fremdkapital.ToDouble();
                kredit.Fremdkapitalspezifisch                         = 0;
                kredit.KreditLaufzeit                                 = persistierung.Input.KreditLaufzeit.ToDouble();
                kredit.Kreditname                                     = persistierung.Input.Kreditname;
                // Kreditsumme is set from the same value as Fremdkapital, so both start out equal.
                kredit.Kreditsumme                                    = persistierung.Input.Fremdkapital.ToDouble();
                kredit.Kreditzins                                     = persistierung.Input.Kreditzins.ToDouble();
                kredit.Tilgungsfrist                                  = persistierung.Input.Tilgungsfrist;
                // A new list holding only this credit replaces any credits the model had.
                this.EconomyModel.Kredite                             = new List<CreditModel>();
                this.EconomyModel.Kredite.Add                             ( kredit);

                // Both marginal tax rates, the rate change point and the sales tax rate are set to
                // 0 rather than read; only the three tax flags come from the file.
                this.EconomyModel.Steuern                             = new Taxes();
                this.EconomyModel.Steuern.Grenzsteuersatz1            = 0;
                this.EconomyModel.Steuern.Grenzsteuersatz2            = 0;
                this.EconomyModel.Steuern.Steuernberuecksichtigen     = persistierung.Input.Steuernberuecksichtigen.ToBool();
                this.EconomyModel.Steuern.SteuersatzAenderungszeitpunkt= 0;
                this.EconomyModel.Steuern.Umsatzsteuerbefreiung       = persistierung.Input.Umsatzsteuerbefreiung.ToBool();
                this.EconomyModel.Steuern.Umsatzsteuersatz            = 0;
                this.EconomyModel.Steuern.ZweiterSteuersatz           = persistierung.Input.ZweiterSteuersatz.ToBool();

                // The depreciation type is fixed at 0, while duration and rate come from the file;
                // unlike Load, the rate is kept whatever the tax flag says.
                this.EconomyModel.Abschreibung                        = new Depreciation();
                this.EconomyModel.Abschreibung.Abschreibungsart       = 0;
                this.EconomyModel.Abschreibung.Abschreibungsdauer     = persistierung.Input.Abschreibungsdauer.ToDouble();
                this.EconomyModel.Abschreibung.Abschreibungsrate      = persistierung.Input.Abschreibungsrate.ToDouble();
            }
            #endregion
            #region Results
            // Only the five headline results are restored; the cash flow totals stay at the
            // defaults of the new CashFlow object.
            if (persistierung.Results != null)
            {
                this.EconomyModel.Results                             = new EconomyResults();
                this.EconomyModel.Results.Kapitalwert                 = persistierung.Results.Kapitalwert.ToDouble();
                this.EconomyModel.Results.Amortisationszeit           = persistierung.Results.Amortisationszeit.ToDouble();
                this.EconomyModel.Results.Mindestlaufzeit             = persistierung.Results.Mindestlaufzeit.ToDouble();
                this.EconomyModel.Results.Rendite                     = persistierung.Results.Rendite.ToDouble();
                this.EconomyModel.Results.Stromgestehungskosten       = persistierung.Results.Stromgestehungskosten.ToDouble();

                this.EconomyModel.Results.CashFlow                    = new CashFlow();
                this.EconomyModel.Results.CashFlow.PeriodenErgebnisse = new List<PeriodResults>();

                // The period list gets one default entry, so code reading the first period finds
                // an element, but with no stored values.
                this.EconomyModel.Results.CashFlow.PeriodenErgebnisse.Add(new PeriodResults());
            }
            #endregion

            // Only the market price is taken from the old Model block; the price development
            // factors keep their current values.
            if (persistierung.Model != null)
            {
                this.EconomyModel.SolarElectricityMarketPrice        = persistierung.Model.SolarElectricityMarketPrice.ToDouble();
            }
            
            // Returns the deserialized old-format object as read, independent of the changes made
            // to the model.
            return persistierung;
        }

        /// <summary>
        /// Savefunktion for PaymentSequence to serial Zahlungsfolge
        /// </summary>
        /// <param name="paymentSequence">Die Zahlungsfolge, die umgewandelt werden soll</param>
        public Zahlungsfolge SaveAsZahlungsfolge(PaymentSequence paymentSequence)
        {
            // Flattens a payment sequence into its serializable form, turning each value into text
            // with ToInvString; LoadPaymentSequence is the reverse step.
            Zahlungsfolge zahlungsfolge = new Zahlungsfolge();

            zahlungsfolge.DetaillierteEingabe = paymentSequence.DetaillierteEingabe.ToInvString();
            zahlungsfolge.Spezifisch = paymentSequence.Spezifisch.ToInvString();
            zahlungsfolge.Summe = paymentSequence.Summe.ToInvString();
            // The position array is sized to the list count, so a sequence with no positions
            // yields an empty array rather than null.
            zahlungsfolge.Positionen = new Position[paymentSequence.Positionen.Count];

            for (int i = 0; i < paymentSequence.Positionen.Count; i++)
            {
                zahlungsfolge.Positionen[i] = new Position();

                // Positions are copied by index, keeping their order; the name is stored as is and
                // the three numeric fields as text.
                zahlungsfolge.Positionen[i].Positionsname = paymentSequence.Positionen[i].Positionsname;
                zahlungsfolge.Positionen[i].Betrag = paymentSequence.Positionen[i].Betrag.ToInvString();
                zahlungsfolge.Positionen[i].NutzungsdauerInJahre = paymentSequence.Positionen[i].NutzungsdauerInJahre.ToInvString();
                zahlungsfolge.Positionen[i].Preisaenderungsfaktor = paymentSequence.Positionen[i].Preisaenderungsfaktor.ToInvString();
            }

            // The returned object is attached directly to the serialization tree by Save.
            return zahlungsfolge;
        }

        /// <summary>
        /// Loadfunktion for serial Zahlungsfolge to PaymentSequence
        /// </summary>
        /// <param name="zahlungsfolge">Die serialisierte Zahlungsfolge, die umgewandelt werden soll</param>
        public PaymentSequence LoadPaymentSequence(Zahlungsfolge zahlungsfolge)
        {
            // Always returns a new sequence; when the argument is null, nothing is copied and the
            // sequence keeps the state its constructor gives it.
            PaymentSequence paymentsequence = new PaymentSequence();

            if (zahlungsfolge != null)
            {
                paymentsequence.DetaillierteEingabe = zahlungsfolge.DetaillierteEingabe.ToBool();
                paymentsequence.Spezifisch = zahlungsfolge.Spezifisch.ToDouble();
                paymentsequence.Summe = zahlungsfolge.Summe.ToDouble();
                // The position list is replaced here, so any positions the constructor might have
                // added are dropped whenever a stored sequence exists.
                paymentsequence.Positionen = new System.Collections.Generic.List<PaymentPosition>();
            }
            // A stored sequence without a position array leaves the new, empty list, e.g. a header
            // with Summe 500 and no positions loads with Summe 500 and zero positions.
            if (zahlungsfolge != null && zahlungsfolge.Positionen != null)
            {
                for (int i = 0; i < zahlungsfolge.Positionen.Length; i++)
                {
                    PaymentPosition position = new PaymentPosition();

                    position.Positionsname = zahlungsfolge.Positionen[i].Positionsname;
                    position.Betrag = zahlungsfolge.Positionen[i].Betrag.ToDouble();
                    position.NutzungsdauerInJahre = zahlungsfolge.Positionen[i].NutzungsdauerInJahre.ToDouble();
                    position.Preisaenderungsfaktor = zahlungsfolge.Positionen[i].Preisaenderungsfaktor.ToDouble();

                    // Positions are appended in stored order, so a sequence saved with three
                    // positions comes back with the same three in the same order.
                    paymentsequence.Positionen.Add(position);
                }
            }
            // The caller assigns this object to the model, replacing the previous sequence rather
            // than merging into it.
            return paymentsequence;
        }
        #endregion
    }
}
