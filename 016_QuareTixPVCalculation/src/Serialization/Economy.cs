// XML classes of the economy files (namespace QuareTix.PV.Serialization), written and read by
// EconomyPersistierung with XmlSerializer. Numbers and flags are kept as invariant-culture texts.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>Economy file of a project (inputs, results, model settings).</summary>
    [Serializable]
    [XmlRoot("PVEconomyExtended")]
    public class PVEconomyExtended
    {
        /// <summary>
        /// Each public property becomes a child element named exactly after it, so renaming a
        /// property changes the file format and files written earlier no longer fill it. A null
        /// part is left out when writing and stays null when a file lacks it.
        /// </summary>
        public PVEconomyExtendedConfiguration Configuration { get; set; }

        /// <summary>
        /// Input, Model and Results are filled only as far as their elements exist in the file, so
        /// code that uses a loaded file has to allow for any of them being null.
        /// </summary>
        public PVEconomyExtendedInput Input { get; set; }

        public PVEconomyExtendedModel Model { get; set; }

        public PVEconomyExtendedResults Results { get; set; }
    }

    /// <summary>Directories and files of the economy calculation.</summary>
    [Serializable]
    public class PVEconomyExtendedConfiguration
    {
        public string ConfigDir { get; set; }

        public string DBDir { get; set; }

        public string RootDir { get; set; }

        public string IniFileName { get; set; }

        public string ProjectDir { get; set; }

        public string TempDir { get; set; }

        public string Helpfile { get; set; }
    }

    /// <summary>Inputs of the economy calculation; numbers are invariant-culture texts.</summary>
    [Serializable]
    public class PVEconomyExtendedInput
    {
        /// <summary>
        /// With XmlArrayItem the array is written as a MonatlicheEinsparungen element holding one
        /// Wert element per entry. The class fixes no length, so the count read back is whatever
        /// the file holds, and a null array writes no element.
        /// </summary>
        [XmlArrayItem("Wert")]
        public string[] MonatlicheEinsparungen { get; set; }

        [XmlArrayItem("Wert")]
        public string[] MonatlicheVerguetung { get; set; }

        public string PVLeistung { get; set; }

        public string ErzeugterStrom { get; set; }

        public string Bruttoangaben { get; set; }

        public string Kapitalzins { get; set; }

        public string Betrachtungszeitraum { get; set; }

        public string Inbetriebnahme { get; set; }

        /// <summary>
        /// Every payment group of the input uses the same Zahlungsfolge shape, so a change to that
        /// class alters all seven groups in the file at once.
        /// </summary>
        public Zahlungsfolge Investitionen { get; set; }

        public Zahlungsfolge EinmaligeZahlungen { get; set; }

        public Zahlungsfolge Foerderungen { get; set; }

        public Zahlungsfolge Betriebskosten { get; set; }

        public Zahlungsfolge VerbrauchsgebundeneKosten { get; set; }

        public Zahlungsfolge SonstigeKosten { get; set; }

        public Zahlungsfolge SonstigeErloese { get; set; }

        /// <summary>
        /// Written as a Kredite element with one Kredit element per credit. An empty array gives an
        /// empty Kredite element, while null gives none.
        /// </summary>
        [XmlArrayItem("Kredit")]
        public PVEconomyExtendedInputKredit[] Kredite { get; set; }

        public PVEconomyExtendedInputSteuern Steuern { get; set; }

        public PVEconomyExtendedInputAbschreibung Abschreibung { get; set; }
    }

    /// <summary>One credit.</summary>
    [Serializable]
    public class PVEconomyExtendedInputKredit
    {
        /// <summary>
        /// Every credit field is a string here, including AnnuitaetenKredit and Tilgungsfrist,
        /// which PVEconomyInput keeps as bool and double, so the serializer does not check their
        /// texts when reading.
        /// </summary>
        public string Kreditname { get; set; }

        public string Anlaufjahre { get; set; }

        public string AnnuitaetenKredit { get; set; }

        public string Auszahlungsrate { get; set; }

        public string Fremdkapital { get; set; }

        public string Fremdkapitalspezifisch { get; set; }

        public string KreditLaufzeit { get; set; }

        public string Kreditzins { get; set; }

        public string Tilgungsfrist { get; set; }
    }

    /// <summary>Tax settings.</summary>
    [Serializable]
    public class PVEconomyExtendedInputSteuern
    {
        public string Grenzsteuersatz1 { get; set; }

        public string Grenzsteuersatz2 { get; set; }

        public string Steuernberuecksichtigen { get; set; }

        public string SteuersatzAenderungszeitpunkt { get; set; }

        public string Umsatzsteuerbefreiung { get; set; }

        public string Umsatzsteuersatz { get; set; }

        public string ZweiterSteuersatz { get; set; }
    }

    /// <summary>Depreciation settings.</summary>
    [Serializable]
    public class PVEconomyExtendedInputAbschreibung
    {
        public string Abschreibungsart { get; set; }

        public string Abschreibungsdauer { get; set; }

        public string Abschreibungsrate { get; set; }
    }

    /// <summary>Price development settings.</summary>
    [Serializable]
    public class PVEconomyExtendedModel
    {
        public string SolarElectricityMarketPrice { get; set; }

        public string StrompreisaenderungsFaktor { get; set; }

        public string PreisaenderungsFaktorEinspeiseverguetung { get; set; }

        public string PreisaenderungsFaktorEigenverbrauchsverguetung { get; set; }

        public string PreisaenderungsFaktorGrundverguetung { get; set; }

        /// <summary>
        /// The element name follows this property's spelling letter by letter, and XML names are
        /// case- and spelling-sensitive, so any renaming stops existing files from filling it.
        /// </summary>
        public string SetTariffGueltigkeitAsInebtriebnahmeDatum { get; set; }
    }

    /// <summary>Results of the economy calculation.</summary>
    [Serializable]
    public class PVEconomyExtendedResults
    {
        /// <summary>
        /// Results are plain texts like the inputs; reading a file sets them as stored and
        /// recalculates nothing.
        /// </summary>
        public string Kapitalwert { get; set; }

        public string Amortisationszeit { get; set; }

        public string Mindestlaufzeit { get; set; }

        public string Rendite { get; set; }

        public string Stromgestehungskosten { get; set; }

        public PVEconomyExtendedResultsCashFlow CashFlow { get; set; }
    }

    /// <summary>Cash flow totals and the results of each period.</summary>
    [Serializable]
    public class PVEconomyExtendedResultsCashFlow
    {
        /// <summary>
        /// The totals ending in Gesamt are stored beside the periods and not derived from them on
        /// reading, so nothing in these classes keeps them consistent with PeriodenErgebnisse.
        /// </summary>
        public string EigenfinanzierungGesamt { get; set; }

        public string EinspeiseverguetungGesamt { get; set; }

        public string EinsparungenGesamt { get; set; }

        public string AbschreibungenGesamt { get; set; }

        public string SummeInvestitionenGesamt { get; set; }

        public string SummeFoerderungenGesamt { get; set; }

        public string SummeKreditzahlungenGesamt { get; set; }

        public string SummeKreditzinsenGesamt { get; set; }

        public string ErgebnisVorSteuernGesamt { get; set; }

        public string SteuererstattungGesamt { get; set; }

        public string ErgebnisNachSteuernGesamt { get; set; }

        public string CashFlowNachSteuernGesamt { get; set; }

        public string ZahlungsfolgenVerzinsung { get; set; }

        /// <summary>
        /// The attribute names each item element PeriodenErgebnis rather than after the item type,
        /// so each period appears as a PeriodenErgebnis element inside PeriodenErgebnisse.
        /// </summary>
        [XmlArrayItem("PeriodenErgebnis")]
        public PVEconomyExtendedResultsCashFlowPeriodenErgebnisse[] PeriodenErgebnisse { get; set; }
    }

    /// <summary>Cash flow of one period (year).</summary>
    [Serializable]
    public class PVEconomyExtendedResultsCashFlowPeriodenErgebnisse
    {
        /// <summary>
        /// Periode is a text like the other fields; the order of the periods in the array is the
        /// order of their elements in the file, not a sort by this value.
        /// </summary>
        public string Periode { get; set; }

        public string Eigenfinanzierung { get; set; }

        public string Betriebskosten { get; set; }

        public string Verbrauchskosten { get; set; }

        public string SonstigeKosten { get; set; }

        public string Einmalzahlungen { get; set; }

        public string SonstErloeseEinsparungen { get; set; }

        public string Einspeiseverguetung { get; set; }

        public string Einsparung { get; set; }

        public string Abschreibungen { get; set; }

        public string SummeInvestitionen { get; set; }

        public string SummeFoerderungen { get; set; }

        public string SummeKreditzahlungen { get; set; }

        public string SummeKreditzinsen { get; set; }

        public string ErgebnisVorSteuern { get; set; }

        public string Steuererstattung { get; set; }

        public string AusstehendeKreditzahlungen { get; set; }

        public string ErgebnisNachSteuern { get; set; }

        public string CashFlowNachSteuern { get; set; }

        public string KumulierterCashFlow { get; set; }

        public string KumulierterCashFlowOhneKredite { get; set; }
    }

    /// <summary>A payment sequence: total or detailed positions.</summary>
    [Serializable]
    public class Zahlungsfolge
    {
        /// <summary>
        /// A payment sequence keeps the Summe text and the Positionen list side by side, and the
        /// class does not tie one to the other, so either may be present or missing in a file.
        /// </summary>
        public string DetaillierteEingabe { get; set; }

        public string Spezifisch { get; set; }

        public string Summe { get; set; }

        [XmlArrayItem("Position")]
        public Position[] Positionen { get; set; }
    }

    /// <summary>One position of a payment sequence.</summary>
    [Serializable]
    public class Position
    {
        public string Positionsname { get; set; }

        public string Betrag { get; set; }

        public string NutzungsdauerInJahre { get; set; }

        public string Preisaenderungsfaktor { get; set; }
    }

    /// <summary>Economy file of the older format (read only, by LoadOldEconomy).</summary>
    [Serializable]
    [XmlRoot("PVEconomy")]
    public class PVEconomy
    {
        /// <summary>
        /// PVEconomy differs from PVEconomyExtended in its root element name. XmlSerializer rejects
        /// a document whose root does not match, so a file must be read with the class of its own
        /// format.
        /// </summary>
        public PVEconomyInput Input { get; set; }

        public PVEconomyModel Model { get; set; }

        public PVEconomyResults Results { get; set; }
    }

    /// <summary>Inputs of the older economy format.</summary>
    [Serializable]
    public class PVEconomyInput
    {
        [XmlArrayItem("Wert")]
        public string[] MonatlicheEinsparungen { get; set; }

        [XmlArrayItem("Wert")]
        public string[] MonatlicheVerguetung { get; set; }

        /// <summary>File of the feed-in tariff that the project used.</summary>
        public string EinspeisetarifFilename { get; set; }

        public string PVLeistung { get; set; }

        public string StromEinspeisungHT { get; set; }

        public string Bruttoangaben { get; set; }

        public string Kapitalzins { get; set; }

        public string Betrachtungszeitraum { get; set; }

        public string Investitionskosten { get; set; }

        /// <summary>
        /// Unlike most fields this is a bool, so its element must hold xs:boolean text (true,
        /// false, 1 or 0). Anything else makes reading the whole file fail, and a missing element
        /// leaves false.
        /// </summary>
        public bool Investitionskostenspezifisch { get; set; }

        public string Foerderungen { get; set; }

        public bool Foerderungenspezifisch { get; set; }

        public string Betriebskosten { get; set; }

        /// <summary>
        /// Betriebskostenspezifisch is a string, while Investitionskostenspezifisch and
        /// Foerderungenspezifisch are bool, so only those two are checked on reading.
        /// </summary>
        public string Betriebskostenspezifisch { get; set; }

        /// <summary>
        /// The element name is lower-case anlaufjahre. Since XML names are case-sensitive, an
        /// element spelled Anlaufjahre is ignored and this property stays null.
        /// </summary>
        public string anlaufjahre { get; set; }

        public bool AnnuitaetenKredit { get; set; }

        public string Auszahlungsrate { get; set; }

        public string Fremdkapital { get; set; }

        public string KreditLaufzeit { get; set; }

        public string Kreditname { get; set; }

        public string Kreditzins { get; set; }

        /// <summary>
        /// Tilgungsfrist is read with xs:double rules, which are culture-independent, so a decimal
        /// comma in the file makes reading fail; a missing element leaves 0.
        /// </summary>
        public double Tilgungsfrist { get; set; }

        public string Steuernberuecksichtigen { get; set; }

        public string Umsatzsteuerbefreiung { get; set; }

        public string ZweiterSteuersatz { get; set; }

        public string Abschreibungsdauer { get; set; }

        public string Abschreibungsrate { get; set; }
    }

    /// <summary>Model settings of the older economy format.</summary>
    [Serializable]
    public class PVEconomyModel
    {
        public string SolarElectricityMarketPrice { get; set; }
    }

    /// <summary>Results of the older economy format.</summary>
    [Serializable]
    public class PVEconomyResults
    {
        /// <summary>
        /// The older results carry only these five headline values and no cash flow.
        /// </summary>
        public string Kapitalwert { get; set; }

        public string Amortisationszeit { get; set; }

        public string Mindestlaufzeit { get; set; }

        public string Rendite { get; set; }

        public string Stromgestehungskosten { get; set; }
    }
}
