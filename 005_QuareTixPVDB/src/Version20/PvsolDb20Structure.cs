/*
 * Holds the text keys of a version 2.0 data structure as public static strings, so code that reads
 * or writes that structure can name each column or field label through one shared member instead
 * of repeating the literal. Most labels are German and keep their spaces, umlauts, dots, colons,
 * brackets and hyphens exactly as written, so a lookup by any of these strings matches only a name
 * that is identical character for character. The class has no methods and no state beyond these
 * strings; _DS_Version carries the structure's version text.
 */
namespace QuareTix.PV.DB.Version20
{
    public class PvsolDb20Structure
    {
        /// <summary>
        /// The numeric keys are text, not numbers, so they should be compared as strings rather
        /// than parsed; they appear in ordinal text order ("0", "10", "100", "20", "30", "5",
        /// "50"), not numeric order.
        /// </summary>
        public static string _DB_0 = "0";

        public static string _DB_10 = "10" ;

        public static string _DB_100 = "100" ;

        public static string _DB_20 = "20" ;
        
        public static string _DB_30 = "30" ;
        
        public static string _DB_5 = "5" ;

        public static string _DB_50 = "50" ;


        /// <summary>
        /// Keys like this one contain spaces, a colon and an umlaut, so any SQL text built from
        /// them would need the name delimited to be read as one identifier.
        /// </summary>
        public static string _DB_Aenderung_des_WR_eta_Eingangsspannung = "Änderung des WR eta: Eingangsspannung";
        public static string _DB_Aenderungsdatum = "Änderungsdatum";

        public static string _DB_Alpha = "Alpha";

        public static string _DB_AnzahlDioden = "Anzahl Dioden";

        public static string _DB_AnzahlZellen = "Anzahl Zellen";

        public static string _DB_Anzahl_DC_Eingaenge = "Anzahl DC-Eingänge";

        public static string _DB_Anzahl_Einspeisephasen = "Anzahl Einspeisephasen";

        public static string _DB_Anzahl_MPP_Tracker = "Anzahl MPP-Tracker";

        public static string _DB_Bearbeiter = "Bearbeiter";

        public static string _DB_Breite = "Breite";

        public static string _DB_Datei26 = "Datei26";

        public static string _DB_Einspeisung_ab_kw = "Einspeisung ab kW";

        public static string _DB_Epsilon = "Epsilon";

        /// <summary>
        /// This key spells the umlaut as "oe", while _DB_Hoehe below uses "ö"; both spellings occur
        /// in the stored names, so neither form can be converted into the other without breaking a
        /// match.
        /// </summary>
        public static string _DB_Erhoehung_U0 = "Erhoehung U0";

        public static string _DB_Eta_MPP_100 = "Eta MPP 100";

        public static string _DB_Eta_MPP_20 = "Eta MPP 20";

        public static string _DB_EuroEta = "EuroEta";

        public static string _DB_FF1 = "FF1";

        public static string _DB_FF2 = "FF2";

        public static string _DB_Feld30 = "Feld30";

        public static string _DB_G0 = "G0";

        public static string _DB_G2 = "G2";

        public static string _DB_GUID = "GUID";

        public static string _DB_GUID26 = "GUID26";

        public static string _DB_Gewicht = "Gewicht";

        public static string _DB_Hersteller = "Hersteller";

        public static string _DB_HerstellerBez = "HerstellerBez";

        public static string _DB_Hoehe = "Höhe";

        public static string _DB_ID = "ID";

        public static string _DB_Impp2 = "Impp2";

        public static string _DB_Isc2 = "Isc2";

        public static string _DB_IstBeschaedigt = "Ist beschädigt";

        public static string _DB_IstStandardZellverschaltung = "Ist Standard Zellverschaltung";

        public static string _DB_K = "K";

        public static string _DB_Kennung26 = "Kennung26";

        public static string _DB_Kontrolle = "Kontrolle";

        public static string _DB_Kurzschlussstrom = "Kurzschlussstrom";

        public static string _DB_Leerlaufspannung = "Leerlaufspannung";

        public static string _DB_Leistungskoeffizient = "Leistungskoeffizient";

        public static string _DB_MaxLeistung_AC = "Max.-Leistung AC";

        public static string _DB_MaxSpannung_DC = "Max.-Spannung DC";

        public static string _DB_MaxStrom_DC = "Max.-Strom DC";

        public static string _DB_Max_PV_Leistung = "Max PV-Leistung";

        /// <summary>
        /// The value, not the member name, is the label that gets matched: this member holds "Max.
        /// Einspeiseleistung".
        /// </summary>
        public static string _DB_Max_m_Entities_Leistung = "Max. Einspeiseleistung";

        public static string _DB_MitStandardteillastverhalten = "Mit Standardteillastverhalten";

        public static string _DB_ModKap = "ModKap";

        public static string _DB_Module = "Module";

        public static string _DB_Modulwirkungsgrad = "Modulwirkungsgrad";

        public static string _DB_Multistring_maximale_Leistung_pro_Eingang = "Multistring: maximale Leistung pro Eingang";

        public static string _DB_Multistring_maximaler_Strom_eingang = "Multistring: maximaler Strom pro Eingang";

        public static string _DB_Nacht_Verbrauch = "Nacht Verbrauch";

        public static string _DB_Nennleistung = "Nennleistung";

        public static string _DB_Nennleistung_AC = "Nennleistung AC";

        public static string _DB_Nennleistung_DC = "Nennleistung DC";

        public static string _DB_Nennspannung_DC = "Nennspannung DC";

        public static string _DB_Nennstrom_DC = "Nennstrom DC";

        public static string _DB_Rahmenbreite = "Rahmenbreite";

        public static string _DB_Spannung_im_MPP = "Spannung im MPP";

        public static string _DB_Spannungskoeffizient = "Spannungskoeffizient";

        public static string _DB_Standby_Verbrauch = "Standby Verbrauch";

        public static string _DB_Strom_im_MPP = "Strom im MPP";

        public static string _DB_Stromkoeffizient = "Stromkoeffizient";

        public static string _DB_T2 = "T2";

        public static string _DB_Tiefe = "Tiefe";


        /// <summary>
        /// The label itself contains square brackets, so inside SQL Server bracket delimiting the
        /// closing "]" would have to be doubled, giving [Toleranz [%]]].
        /// </summary>
        public static string _DB_Toleranz_proz = "Toleranz [%]";

        public static string _DB_Trafolos = "Trafolos";

        public static string _DB_Typ = "Typ";

        public static string _DB_Typ26 = "Typ26";

        public static string _DB_U0_bei_100 = "U0 bei 100";

        public static string _DB_U_MPP_Max = "U-MPP-Max";

        public static string _DB_U_MPP_Min = "U-MPP-Min";

        public static string _DB_Umpp2 = "Umpp2";

        public static string _DB_Uoc2 = "Uoc2";

        public static string _DB_WR_Netz = "WR-Netz";

        public static string _DB_Winkelk = "Winkelk";

        public static string _DB_Zelltyp = "Zelltyp";
        public static string _DB_ParallelBetrieb = "Parallelbetrieb";
        public static string _DB_ZellGroesse_ID = "ZellGroesse_ID";

        /// <summary>
        /// Several keys from here on start with a lowercase letter; a case-sensitive comparison
        /// only matches this exact casing.
        /// </summary>
        public static string _DB_herstellerGuid = "herstellerGuid";

        public static string _DB_isUserDatensatz = "isUserDatensatz";

        public static string _DB_lieferbar = "lieferbar";

        public static string _DB_maxEta = "maxEta";

        public static string _DB_max_DC_Eingangsleistung = "max. DC-Eingangsleistung";

        public static string _DB_max_Systemspannung = "max. Systemspannung";
 
        public static string _DB_negProz = "negProz";

        public static string _DB_nurTrafoWR = "nurTrafoWR";

        public static string _DB_posProz = "posProz";

        public static string _DB_unternehmen = "unternehmen";
    
        public static string _DB_webaddress = "webaddress";

        /// <summary>
        /// Unlike the _DB_ members, this value is a version string for the structure as a whole and
        /// not a column or field label.
        /// </summary>
        public static string _DS_Version = "2.0";


    }
}
