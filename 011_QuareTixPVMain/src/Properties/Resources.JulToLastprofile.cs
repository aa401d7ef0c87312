namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        
        public static string RS_Jul {
            get {
                return ResourceManager.GetString(StringTable.Get(197616), resourceCulture);
            }
        }
        
        public static string RS_Jun {
            get {
                return ResourceManager.GetString(StringTable.Get(197632), resourceCulture);
            }
        }
        
        public static string RS_Kabel {
            get {
                return ResourceManager.GetString(StringTable.Get(197648), resourceCulture);
            }
        }
        
        public static string RS_Kabel1 {
            get {
                return ResourceManager.GetString(StringTable.Get(197668), resourceCulture);
            }
        }
        
        public static string RS_KabelDefinieren {
            get {
                return ResourceManager.GetString(StringTable.Get(197690), resourceCulture);
            }
        }
        
        public static string RS_Kabelkomponenten {
            get {
                return ResourceManager.GetString(StringTable.Get(197730), resourceCulture);
            }
        }
        
        public static string RS_Kabellaenge {
            get {
                return ResourceManager.GetString(StringTable.Get(197772), resourceCulture);
            }
        }
        
        public static string RS_KabellaengeHinUndZurueck {
            get {
                return ResourceManager.GetString(StringTable.Get(197804), resourceCulture);
            }
        }
        
        public static string RS_Kabelplan {
            get {
                return ResourceManager.GetString(StringTable.Get(197862), resourceCulture);
            }
        }
        
        public static string RS_Kabelquerschnitt {
            get {
                return ResourceManager.GetString(StringTable.Get(197890), resourceCulture);
            }
        }
        
        public static string RS_KabelquerschnittDerACHauptleitung {
            get {
                return ResourceManager.GetString(StringTable.Get(197932), resourceCulture);
            }
        }
        
        public static string RS_KabelquerschnittDerDCHauptleitung {
            get {
                return ResourceManager.GetString(StringTable.Get(198008), resourceCulture);
            }
        }
        
        public static string RS_KabelquerschnittDerStringleitung {
            get {
                return ResourceManager.GetString(StringTable.Get(198084), resourceCulture);
            }
        }
        
        public static string RS_Kabels {
            get {
                return ResourceManager.GetString(StringTable.Get(198158), resourceCulture);
            }
        }
        
        public static string RS_Kabelverluste {
            get {
                return ResourceManager.GetString(StringTable.Get(198180), resourceCulture);
            }
        }
        
        public static string RS_KabelwerteEinfuegen {
            get {
                return ResourceManager.GetString(StringTable.Get(198216), resourceCulture);
            }
        }
        
        public static string RS_KabelwerteKopieren {
            get {
                return ResourceManager.GetString(StringTable.Get(198264), resourceCulture);
            }
        }
        
        public static string RS_KabelZu {
            get {
                return ResourceManager.GetString(StringTable.Get(198310), resourceCulture);
            }
        }
        
        public static string RS_Kapazitaet {
            get {
                return ResourceManager.GetString(StringTable.Get(198334), resourceCulture);
            }
        }
        
        public static string RS_Kapazitaetskennlinie {
            get {
                return ResourceManager.GetString(StringTable.Get(198364), resourceCulture);
            }
        }
        
        public static string RS_Kapitalwert {
            get {
                return ResourceManager.GetString(StringTable.Get(198414), resourceCulture);
            }
        }
        
        public static string RS_Kapitalzins {
            get {
                return ResourceManager.GetString(StringTable.Get(198446), resourceCulture);
            }
        }
        
        public static string RS_Kein_Bild_vorhanden {
            get {
                return ResourceManager.GetString(StringTable.Get(198478), resourceCulture);
            }
        }
        
        public static string RS_Keine_Anlage {
            get {
                return ResourceManager.GetString(StringTable.Get(198526), resourceCulture);
            }
        }
        
        public static string RS_Keine_Wirtschaftlichkeitsbetrachtung {
            get {
                return ResourceManager.GetString(StringTable.Get(198560), resourceCulture);
            }
        }
        
        public static string RS_KeineAuswahl {
            get {
                return ResourceManager.GetString(StringTable.Get(198642), resourceCulture);
            }
        }
        
        public static string RS_KeineBatterieWRVerschaltung {
            get {
                return ResourceManager.GetString(StringTable.Get(198676), resourceCulture);
            }
        }
        
        public static string RS_KeineBatterieWRVerschaltung_1Phasig {
            get {
                return ResourceManager.GetString(StringTable.Get(198740), resourceCulture);
            }
        }
        
        public static string RS_KeineBatterieWRVerschaltung_3Phasig {
            get {
                return ResourceManager.GetString(StringTable.Get(198820), resourceCulture);
            }
        }
        
        public static string RS_KeineErgebnisse {
            get {
                return ResourceManager.GetString(StringTable.Get(198900), resourceCulture);
            }
        }
        
        public static string RS_KeineFunktion {
            get {
                return ResourceManager.GetString(StringTable.Get(198940), resourceCulture);
            }
        }
        
        public static string RS_KeinEintrag {
            get {
                return ResourceManager.GetString(StringTable.Get(198976), resourceCulture);
            }
        }
        
        public static string RS_KeineKlimadatenGefunden {
            get {
                return ResourceManager.GetString(StringTable.Get(199008), resourceCulture);
            }
        }
        
        public static string RS_KeineLeerenEintraege {
            get {
                return ResourceManager.GetString(StringTable.Get(199064), resourceCulture);
            }
        }
        
        public static string RS_KeineNeuenErgebnisseWirtschaftlichkeit {
            get {
                return ResourceManager.GetString(StringTable.Get(199114), resourceCulture);
            }
        }
        
        public static string RS_KeinErgebnisBeiPLZSuche {
            get {
                return ResourceManager.GetString(StringTable.Get(199200), resourceCulture);
            }
        }
        
        public static string RS_KeineSimulation {
            get {
                return ResourceManager.GetString(StringTable.Get(199256), resourceCulture);
            }
        }
        
        public static string RS_KeineVerbindungZumInternetVorhanden {
            get {
                return ResourceManager.GetString(StringTable.Get(199296), resourceCulture);
            }
        }
        
        public static string RS_KeinInternetVorhandenKeinNEC {
            get {
                return ResourceManager.GetString(StringTable.Get(199376), resourceCulture);
            }
        }
        
        public static string RS_KeinLastabwurf {
            get {
                return ResourceManager.GetString(StringTable.Get(199442), resourceCulture);
            }
        }
        
        public static string RS_Kennlinie {
            get {
                return ResourceManager.GetString(StringTable.Get(199480), resourceCulture);
            }
        }
        
        public static string RS_Kennlinien {
            get {
                return ResourceManager.GetString(StringTable.Get(199508), resourceCulture);
            }
        }
        
        public static string RS_Kennwerte_bei_STC {
            get {
                return ResourceManager.GetString(StringTable.Get(199538), resourceCulture);
            }
        }
        
        public static string RS_Klimadaten {
            get {
                return ResourceManager.GetString(StringTable.Get(199582), resourceCulture);
            }
        }
        
        public static string RS_KlimadatenKonntenNichtGefundenWerden {
            get {
                return ResourceManager.GetString(StringTable.Get(199612), resourceCulture);
            }
        }
        
        public static string RS_KlimadatenUngleich3DPlanung {
            get {
                return ResourceManager.GetString(StringTable.Get(199694), resourceCulture);
            }
        }
        
        public static string RS_Komma {
            get {
                return ResourceManager.GetString(StringTable.Get(199758), resourceCulture);
            }
        }
        
        public static string RS_Komponenten {
            get {
                return ResourceManager.GetString(StringTable.Get(199778), resourceCulture);
            }
        }
        
        public static string RS_Konfiguration {
            get {
                return ResourceManager.GetString(StringTable.Get(199810), resourceCulture);
            }
        }
        
        public static string RS_Konfiguration_automatisch_berechnen {
            get {
                return ResourceManager.GetString(StringTable.Get(199846), resourceCulture);
            }
        }
        
        public static string RS_KonnteDateiNichtSpeichern {
            get {
                return ResourceManager.GetString(StringTable.Get(199926), resourceCulture);
            }
        }
        
        public static string RS_Kopie {
            get {
                return ResourceManager.GetString(StringTable.Get(199986), resourceCulture);
            }
        }
        
        public static string RS_Kopieren {
            get {
                return ResourceManager.GetString(StringTable.Get(200006), resourceCulture);
            }
        }
        
        public static string RS_Kostenbilanz {
            get {
                return ResourceManager.GetString(StringTable.Get(200032), resourceCulture);
            }
        }
        
        public static string RS_KostenUeberBetrachtungszeitraum {
            get {
                return ResourceManager.GetString(StringTable.Get(200066), resourceCulture);
            }
        }
        
        public static string RS_Kredittilgungen {
            get {
                return ResourceManager.GetString(StringTable.Get(200138), resourceCulture);
            }
        }
        
        public static string RS_Kreditzahlungen {
            get {
                return ResourceManager.GetString(StringTable.Get(200178), resourceCulture);
            }
        }
        
        public static string RS_Kreditzinsen {
            get {
                return ResourceManager.GetString(StringTable.Get(200218), resourceCulture);
            }
        }
        
        public static string RS_Kumulierter_Cashflow_abzueglich_Kredite {
            get {
                return ResourceManager.GetString(StringTable.Get(200252), resourceCulture);
            }
        }
        
        public static string RS_KumulierterCashflow {
            get {
                return ResourceManager.GetString(StringTable.Get(200340), resourceCulture);
            }
        }
        
        public static string RS_Kunde {
            get {
                return ResourceManager.GetString(StringTable.Get(200388), resourceCulture);
            }
        }
        
        public static string RS_Kundenadresse {
            get {
                return ResourceManager.GetString(StringTable.Get(200408), resourceCulture);
            }
        }
        
        public static string RS_KundenAG {
            get {
                return ResourceManager.GetString(StringTable.Get(200444), resourceCulture);
            }
        }
        
        public static string RS_Kundenland {
            get {
                return ResourceManager.GetString(StringTable.Get(200470), resourceCulture);
            }
        }
        
        public static string RS_Kundennr {
            get {
                return ResourceManager.GetString(StringTable.Get(200500), resourceCulture);
            }
        }
        
        public static string RS_Kundennummer {
            get {
                return ResourceManager.GetString(StringTable.Get(200526), resourceCulture);
            }
        }
        
        public static string RS_Kundenstrasse1 {
            get {
                return ResourceManager.GetString(StringTable.Get(200560), resourceCulture);
            }
        }
        
        public static string RS_kWp {
            get {
                return ResourceManager.GetString(StringTable.Get(200598), resourceCulture);
            }
        }
        
        public static string RS_LadeleistungMax {
            get {
                return ResourceManager.GetString(StringTable.Get(200614), resourceCulture);
            }
        }
        
        public static string RS_LadenPP1 {
            get {
                return ResourceManager.GetString(StringTable.Get(200654), resourceCulture);
            }
        }
        
        public static string RS_Ladestrategie {
            get {
                return ResourceManager.GetString(StringTable.Get(200680), resourceCulture);
            }
        }
        
        public static string RS_LadestrategieMitLegende {
            get {
                return ResourceManager.GetString(StringTable.Get(200716), resourceCulture);
            }
        }
        
        public static string RS_Ladewirkungsgrad {
            get {
                return ResourceManager.GetString(StringTable.Get(200772), resourceCulture);
            }
        }
        
        public static string RS_Ladezustand {
            get {
                return ResourceManager.GetString(StringTable.Get(200814), resourceCulture);
            }
        }
        
        public static string RS_Ladezustand_C10 {
            get {
                return ResourceManager.GetString(StringTable.Get(200846), resourceCulture);
            }
        }
        
        public static string RS_LadezustandsabhaengigerLastabwurf {
            get {
                return ResourceManager.GetString(StringTable.Get(200886), resourceCulture);
            }
        }
        
        public static string RS_LadezustandsabhaengigerStart {
            get {
                return ResourceManager.GetString(StringTable.Get(200962), resourceCulture);
            }
        }
        
        public static string RS_Laenge {
            get {
                return ResourceManager.GetString(StringTable.Get(201028), resourceCulture);
            }
        }
        
        public static string RS_Land {
            get {
                return ResourceManager.GetString(StringTable.Get(201050), resourceCulture);
            }
        }
        
        public static string RS_LastabhaengigerLastabwurf {
            get {
                return ResourceManager.GetString(StringTable.Get(201068), resourceCulture);
            }
        }
        
        public static string RS_LastabhaengigerStart {
            get {
                return ResourceManager.GetString(StringTable.Get(201128), resourceCulture);
            }
        }
        
        public static string RS_Lastabwurf {
            get {
                return ResourceManager.GetString(StringTable.Get(201178), resourceCulture);
            }
        }
        
        public static string RS_Lastprofile {
            get {
                return ResourceManager.GetString(StringTable.Get(201208), resourceCulture);
            }
        }
    }
}
