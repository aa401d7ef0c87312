// Project file (project XML, root PVData): written by Save.SaveXml, read by Load and LoadFile.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// [Serializable] only matters to runtime serialization and XmlSerializer ignores it. What
    /// XmlSerializer does need is for every class here to be public with a public parameterless
    /// constructor, which each class gets implicitly. The XmlRoot attribute keeps the root element
    /// named PVData even if the class is renamed.
    /// </summary>
    [Serializable]
    [XmlRoot("PVData")]
    public class PVData
    {
        /// <summary>
        /// Each public property is written as a child element named exactly like the property, in
        /// declaration order. Renaming a property renames its element, and files that carry the old
        /// name then no longer fill it.
        /// </summary>
        public string Applikation { get; set; }
        /// <summary>
        /// XmlSerializer writes a double through XmlConvert, so the text does not depend on the
        /// locale: 2.5 is written as "2.5" everywhere. Text that is not a number makes Deserialize
        /// throw InvalidOperationException, and a missing element leaves 0.
        /// </summary>
        public double Versionsnummer { get; set; }
        public PVDataAnlagenTyp AnlagenTyp { get; set; }
        /// <summary>
        /// Projektdaten below is a separate element with a different shape. Either, both or neither
        /// may be present. A null one is left out when written, and a missing one stays null after
        /// reading, so each must be checked before use.
        /// </summary>
        public PVDataProjektdatenV1 ProjektdatenV1 { get; set; }
        public PVDataProjektdaten Projektdaten { get; set; }
        /// <summary>
        /// An array is written as a wrapper element PVModule that holds one PVDataModulfelder
        /// element per entry; the item elements take the class name. Renaming the item class
        /// therefore renames these elements too. A null array omits the wrapper and reads back as
        /// null.
        /// </summary>
        public PVDataModulfelder[] PVModule { get; set; }
        public PVDataWechselrichter Wechselrichter { get; set; }
        public PVDataKabel Kabel { get; set; }
        public PVDataACNetz ACNetz { get; set; }
        public PVDataErgebnisse Ergebnisse { get; set; }
        public PVDataVerbrauch Verbrauch { get; set; }
        public PVDataBatteriesystem Batteriesystem { get; set; }
        public PVDataMeteo Meteo { get; set; }
        public PVDataDatenbanken Datenbanken { get; set; }
    }

    [Serializable]
    public class PVDataAnlagenTyp
    {
        public string SystemType { get; set; }
        /// <summary>
        /// A bool is a value type, so it is written even when false. A file without the element
        /// reads as false, so absent and unchecked cannot be told apart. SystemType and
        /// FinancialAnalysisType are free text that the serializer does not check.
        /// </summary>
        public bool WithFinancialAnalysis { get; set; }
        public string FinancialAnalysisType { get; set; }
    }

    [Serializable]
    public class PVDataProjektdatenV1
    {
        /// <summary>
        /// A missing WerteType element leaves the property null rather than holding an empty
        /// object, so a reader must test the property itself before reading Value.
        /// </summary>
        public WerteType Bearbeiterin { get; set; }
        public WerteType InbetriebnahmeDatum { get; set; }
        public WerteType Projektabbildung { get; set; }
        public WerteType Projektbeschreibung { get; set; }
        public WerteType Projektnummer { get; set; }
        public WerteType Projekttitel { get; set; }
        public WerteType MeteoFile { get; set; }
        /// <summary>
        /// Nested classes become nested elements. AnlagenStandort and KundenAdresse write the same
        /// five address elements plus Anschrift, but they are distinct types and cannot be assigned
        /// to each other.
        /// </summary>
        public PVDataProjektdatenV1AnlagenStandort AnlagenStandort { get; set; }
        public PVDataProjektdatenV1KundenAdresse KundenAdresse { get; set; }
    }

    [Serializable]
    public class PVDataProjektdatenV1KundenAdresse
    {
        public WerteType City { get; set; }
        /// <summary>
        /// The element carries the property name exactly as written, so Contry is what appears in
        /// the file, here and in the site address.
        /// </summary>
        public WerteType Contry { get; set; }
        public WerteType RoadAndNumber { get; set; }
        public WerteType State { get; set; }
        public WerteType ZIPCode { get; set; }
        public WerteType Anschrift { get; set; }
        /// <summary>
        /// Contact data sits one level deeper, under CustomerDetails. Projektdaten keeps its own
        /// flat Kundendaten instead, so the two project-data shapes store customer fields
        /// differently.
        /// </summary>
        public PVDataProjektdatenV1KundenAdresseCustomerDetails CustomerDetails { get; set; }
    }

    [Serializable]
    public class PVDataProjektdatenV1KundenAdresseCustomerDetails
    {
        public WerteType Kundennummer { get; set; }
        public WerteType Ansprechpartner { get; set; }
        public WerteType Unternehmen { get; set; }
        public WerteType Telefon { get; set; }
        public WerteType Telefax { get; set; }
        public WerteType Mail { get; set; }
    }

    [Serializable]
    public class PVDataProjektdatenV1AnlagenStandort
    {
        public WerteType City { get; set; }
        public WerteType Contry { get; set; }
        public WerteType RoadAndNumber { get; set; }
        public WerteType State { get; set; }
        public WerteType ZIPCode { get; set; }
        public WerteType Anschrift { get; set; }
    }

    [Serializable]
    public class PVDataProjektdaten
    {
        public WerteType Bearbeiterin { get; set; }
        public WerteType Projektabbildung { get; set; }
        public WerteType Projektbeschreibung { get; set; }
        public WerteType Projektnummer { get; set; }
        public WerteType Projektstandort { get; set; }
        public WerteType Projekttitel { get; set; }
        public WerteType MeteoFile { get; set; }
        /// <summary>
        /// Customer fields of the flat project data live here, with two address lines and a country
        /// in place of the split address of the other shape.
        /// </summary>
        public PVDataProjektdatenKundendaten Kundendaten { get; set; }
    }

    [Serializable]
    public class PVDataProjektdatenKundendaten
    {
        public WerteType Adresse1 { get; set; }
        public WerteType Adresse2 { get; set; }
        public WerteType Land { get; set; }
        public WerteType Kundennummer { get; set; }
        public WerteType Ansprechpartner { get; set; }
        public WerteType Unternehmen { get; set; }
        public WerteType Telefon { get; set; }
        public WerteType Telefax { get; set; }
        public WerteType Mail { get; set; }
    }

    [Serializable]
    public class PVDataModulfelder
    {
        /// <summary>
        /// The three identifiers are plain text. The serializer does not check their format, their
        /// uniqueness across PVModule entries or whether they refer to anything.
        /// </summary>
        public string Modulname { get; set; }
        public string ModulfeldID { get; set; }
        public string ModulID { get; set; }
        /// <summary>
        /// Stored as a plain integer. A missing element reads as 0, and text that is not an integer
        /// makes Deserialize fail.
        /// </summary>
        public int Generatorauslegung { get; set; }
        public bool IsWarning { get; set; }
        public WerteType Einbausituation { get; set; }
        public WerteType GewuenschteGeneratorleistung { get; set; }
        public WerteType SolareDeckungsrate { get; set; }
        public WerteType Modulanzahl { get; set; }
        public WerteType Modulausrichtung { get; set; }
        public WerteType Modulneigung { get; set; }
        /// <summary>
        /// Losses form a nested tree: Verluste holds the year and loss values, the shading object
        /// and the simulation losses, each of which may be absent and then reads back null.
        /// </summary>
        public PVDataModulfelderVerluste Verluste { get; set; }
    }

    [Serializable]
    public class PVDataModulfelderVerluste
    {
        public WerteType Jahr1 { get; set; }
        public WerteType Jahr2 { get; set; }
        public WerteType Verlust1 { get; set; }
        public WerteType Verlust2 { get; set; }
        /// <summary>
        /// An integer code next to the WerteType values. A missing element leaves 0.
        /// </summary>
        public int ModuldegradationsArt { get; set; }
        public WerteType Verschattung { get; set; }
        public PVDataModulfelderVerlusteVerschattungsObjekt VerschattungsObjekt { get; set; }
        public PVDataModulfelderVerlusteVerlusteSimulation VerlusteSimulation { get; set; }
    }

    [Serializable]
    public class PVDataModulfelderVerlusteVerlusteSimulation
    {
        /// <summary>
        /// Each flag is stored independently of the yearly WerteType and the monthly arrays. The
        /// serializer does not tie a flag to whether its array is present or how many entries it
        /// has.
        /// </summary>
        public bool HatAlbedoMonatswerte { get; set; }
        public bool HatVerschmutzungsMonatswerte { get; set; }
        public WerteType AlbedoJahreswert { get; set; }
        public WerteType VerschmutzungJahreswert { get; set; }
        public WerteType VerlusteInDioden { get; set; }
        public WerteType MismatchHersteller { get; set; }
        /// <summary>
        /// Each monthly entry is an element of the item class name whose Albedo child holds the
        /// text. There is no text content on the item itself, so there are two element levels per
        /// value.
        /// </summary>
        public PVDataModulfelderVerlusteVerlusteSimulationAlbedoMonatswerte[] AlbedoMonatswerte { get; set; }
        public PVDataModulfelderVerlusteVerlusteSimulationVerschmutzungMonatswerte[] VerschmutzungMonatswerte { get; set; }
    }

    [Serializable]
    public class PVDataModulfelderVerlusteVerlusteSimulationAlbedoMonatswerte
    {
        public string Albedo { get; set; }
    }

    [Serializable]
    public class PVDataModulfelderVerlusteVerlusteSimulationVerschmutzungMonatswerte
    {
        public string Verschmutzung { get; set; }
    }

    [Serializable]
    public class PVDataModulfelderVerlusteVerschattungsObjekt
    {
        /// <summary>
        /// IsHorizon, the percentage and the horizon point list are all written whatever IsHorizon
        /// holds. The serializer does not select between them.
        /// </summary>
        public bool IsHorizon { get; set; }
        public WerteType ProzentualeVerschattung { get; set; }
        public PVDataModulfelderVerlusteVerschattungsObjektHorizontPunkte[] HorizontPunkte { get; set; }
    }

    [Serializable]
    public class PVDataModulfelderVerlusteVerschattungsObjektHorizontPunkte
    {
        /// <summary>
        /// Both angles are integers, so text such as 12.5 in a file makes Deserialize fail; only
        /// whole numbers round-trip.
        /// </summary>
        public int Ausrichtung { get; set; }
        public int Hoehenwinkel { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichter
    {
        /// <summary>
        /// The wiring is nested four array levels deep: Verschaltung, then WRObj, then MPPListe,
        /// then ModulfeldTeil. Each level is written as a wrapper plus one item element per entry,
        /// named after the item class.
        /// </summary>
        public PVDataWechselrichterVerschaltung[] Verschaltung { get; set; }
        public PVDataWechselrichterVerschaltungsgrenzen Verschaltungsgrenzen { get; set; }
        public PVDataWechselrichterVerschaltungskriterien Verschaltungskriterien { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichterVerschaltung
    {
        public PVDataWechselrichterVerschaltungWRObj[] WRObj { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichterVerschaltungWRObj
    {
        public string InverterID { get; set; }
        /// <summary>
        /// A count stored as an integer. A missing element reads as 0.
        /// </summary>
        public int Haeufigkeit { get; set; }
        public bool HatLeistungsOpt { get; set; }
        public PVDataWechselrichterVerschaltungWRObjMPPListe[] MPPListe { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichterVerschaltungWRObjMPPListe
    {
        /// <summary>
        /// Unlike byte[], which XmlSerializer writes as base64 text, an sbyte[] is written as one
        /// child element per entry. Each value must lie between -128 and 127, and text outside that
        /// range fails on read.
        /// </summary>
        public sbyte[] MPPListe { get; set; }
        public PVDataWechselrichterVerschaltungWRObjMPPListeModulfeldTeil[] ModulfeldTeil { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichterVerschaltungWRObjMPPListeModulfeldTeil
    {
        /// <summary>
        /// Both counts are integers. A missing element leaves 0, which the serializer does not
        /// reject.
        /// </summary>
        public int AnzahlInReihe { get; set; }
        public int AnzahlStrings { get; set; }
        public string ModulfeldId { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichterVerschaltungsgrenzen
    {
        /// <summary>
        /// The limits are WerteType text, while the switches further down are bools. A value
        /// element is written whenever its WerteType is non-null, even if the matching switch such
        /// as IstSchieflast or IstMaxSystemSpannung is false.
        /// </summary>
        public WerteType AbsMax_I_WR { get; set; }
        public WerteType AbsMaxDimFaktor { get; set; }
        public WerteType AbsMaxMPP_U_Faktor { get; set; }
        public WerteType AbsMinDimFaktor { get; set; }
        public WerteType AbsMinMPP_U_Faktor { get; set; }
        public WerteType GLeerU { get; set; }
        public WerteType GMaxMPP_U { get; set; }
        public WerteType GMinMPP_U { get; set; }
        public WerteType RelMax_I_WR { get; set; }
        public WerteType RelMaxDimFaktor { get; set; }
        public WerteType RelMaxMPP_U_Faktor { get; set; }
        public WerteType RelMinDimFaktor { get; set; }
        public WerteType RelMinMPP_U_Faktor { get; set; }
        public WerteType Schieflast { get; set; }
        public WerteType TLeerU { get; set; }
        public WerteType TMaxMPP_U { get; set; }
        public WerteType TMinMPP_U { get; set; }
        public WerteType MaxSystemSpannung { get; set; }
        /// <summary>
        /// CosPhi and ProzentualeAbregelung also exist under ACNetz. The two copies are separate
        /// elements, and the serializer keeps them apart without syncing them.
        /// </summary>
        public WerteType CosPhi { get; set; }
        public WerteType ProzentualeAbregelung { get; set; }
        public bool IstDimFaktorBerechnen { get; set; }
        public bool IstSchieflast { get; set; }
        public bool IstMaxSystemSpannung { get; set; }
        public bool NEC_Temperatures { get; set; }
        public bool IstProzentualeAbregelung { get; set; }
    }

    [Serializable]
    public class PVDataWechselrichterVerschaltungskriterien
    {
        /// <summary>
        /// Holds a count as text inside a WerteType, so it is not checked to be a number when the
        /// file is read.
        /// </summary>
        public WerteType AnzahlWRTypen { get; set; }
        public bool IsFreeMPP { get; set; }
        public bool IsMaxBelegen { get; set; }
    }

    [Serializable]
    public class PVDataKabel
    {
        /// <summary>
        /// NetzSpannung, PhasenAnzahl and Gesamtverlust appear again under ACNetz as independent
        /// elements.
        /// </summary>
        public WerteType NetzSpannung { get; set; }
        public WerteType PhasenAnzahl { get; set; }
        public WerteType Gesamtverlust { get; set; }
        public bool IsGesamtverlust { get; set; }
        /// <summary>
        /// Each cable entry holds its AC values plus an MPPKabel array of DC and string cable
        /// values, one wrapper level per array.
        /// </summary>
        public PVDataKabelKabelObjekt[] KabelObjekt { get; set; }
    }

    [Serializable]
    public class PVDataKabelKabelObjekt
    {
        public WerteType KabellaengeAC { get; set; }
        public WerteType QuerschnittAC { get; set; }
        public WerteType KabelMaterialAC { get; set; }
        /// <summary>
        /// Unlike the WerteType members, these are plain strings. A missing element leaves null,
        /// while an empty element reads as an empty string.
        /// </summary>
        public string FI { get; set; }
        public string Leitungsschutzschalter { get; set; }
        public PVDataKabelKabelObjektMPPKabel[] MPPKabel { get; set; }
    }

    [Serializable]
    public class PVDataKabelKabelObjektMPPKabel
    {
        public WerteType KabellaengeDC { get; set; }
        public WerteType QuerschnittDC { get; set; }
        public WerteType KabelMaterialDC { get; set; }
        public WerteType DCVerknuepfung { get; set; }
        public WerteType DCTrenner { get; set; }
        public WerteType KabellaengeString { get; set; }
        public WerteType QuerschnittString { get; set; }
        public WerteType KabelMaterialString { get; set; }
    }

    [Serializable]
    public class PVDataACNetz
    {
        public WerteType NetzSpannung { get; set; }
        public WerteType PhasenAnzahl { get; set; }
        public WerteType CosPhi { get; set; }
        public WerteType ProzentualeAbregelung { get; set; }
        public WerteType Gesamtverlust { get; set; }
        public WerteType CO2kWh { get; set; }
        /// <summary>
        /// Like the bools elsewhere, both flags are always written, and a missing element reads as
        /// false.
        /// </summary>
        public bool IstProzentualeAbregelung { get; set; }
        public bool IsGesamtverlust { get; set; }
    }

    [Serializable]
    public class PVDataErgebnisse
    {
        /// <summary>
        /// Each entry pairs an ID with a checked state. The serializer does not prevent two entries
        /// with the same ID.
        /// </summary>
        public PVDataErgebnisseReportConfigItems[] ReportConfigItems { get; set; }
    }

    [Serializable]
    public class PVDataErgebnisseReportConfigItems
    {
        public string ID { get; set; }
        public bool IsChecked { get; set; }
    }

    [Serializable]
    public class PVDataVerbrauch
    {
        public WerteType Gesamtverbrauch { get; set; }
    }

    [Serializable]
    public class PVDataBatteriesystem
    {
        /// <summary>
        /// BatteryDBId is plain text, while the remaining battery values are WerteType elements
        /// that read back null when missing.
        /// </summary>
        public string BatteryDBId { get; set; }
        public WerteType Company { get; set; }
        public WerteType SystemName { get; set; }
        public WerteType NominalPower { get; set; }
        public WerteType MaxCharge { get; set; }
        public WerteType MaxDischarge { get; set; }
        public WerteType NumberOfBatteriesParrallel { get; set; }
        public WerteType BatteryVoltage { get; set; }
        public WerteType MaxSoc { get; set; }
        public WerteType MinSoc { get; set; }
        public WerteType SocMin { get; set; }
        public WerteType SocBoostStart { get; set; }
        public WerteType SocBoostEnd { get; set; }
        public WerteType SocFloatStart { get; set; }
        public WerteType SocFullEnd { get; set; }
        public WerteType SocEqualEnd { get; set; }
        public WerteType DauerBoost { get; set; }
        public WerteType DauerFull { get; set; }
        public WerteType DauerEqual { get; set; }
        public WerteType ZyklusFull { get; set; }
        public WerteType ZyklusEqual { get; set; }
        /// <summary>
        /// Each point holds load and efficiency as plain text, so no numeric check happens on read,
        /// and a missing child leaves that member null.
        /// </summary>
        public PVDataBatteriesystemEffivencyPoints[] EffivencyPoints { get; set; }
    }

    [Serializable]
    public class PVDataBatteriesystemEffivencyPoints
    {
        public string Auslastung { get; set; }
        public string Wirkungsgrad { get; set; }
    }

    [Serializable]
    public class PVDataMeteo
    {
        /// <summary>
        /// MeteoFile is also stored under ProjektdatenV1 and Projektdaten. The three elements are
        /// independent, and the serializer does not keep them in step.
        /// </summary>
        public WerteType MeteoFile { get; set; }
        public WerteType VerlusteDurchSpektrumsAbweichung { get; set; }
    }

    [Serializable]
    public class PVDataDatenbanken
    {
        public PVDataDatenbankenModuleDB[] ModuleDB { get; set; }
        public PVDataDatenbankenWechselrichterDB[] WechselrichterDB { get; set; }
    }

    [Serializable]
    public class PVDataDatenbankenModuleDB
    {
        /// <summary>
        /// All three lists use the same entry class, so they differ only by the wrapper element
        /// name.
        /// </summary>
        public PVDataDatenbankenFeld[] Felder { get; set; }
        public PVDataDatenbankenFeld[] Unternehmen { get; set; }
        public PVDataDatenbankenFeld[] ZellTyp { get; set; }
    }

    [Serializable]
    public class PVDataDatenbankenWechselrichterDB
    {
        public PVDataDatenbankenFeld[] Felder { get; set; }
        public PVDataDatenbankenFeld[] Unternehmen { get; set; }
    }

    [Serializable]
    public class PVDataDatenbankenFeld
    {
        /// <summary>
        /// XmlAttribute puts Id on the entry element as an attribute, and XmlText puts Value in as
        /// its text. For example, Id "a" with Value "b" is written as &lt;PVDataDatenbankenFeld
        /// Id="a"&gt;b&lt;/PVDataDatenbankenFeld&gt;.
        /// </summary>
        [XmlAttribute]
        public string Id { get; set; }
        [XmlText]
        public string Value { get; set; }
    }
}
