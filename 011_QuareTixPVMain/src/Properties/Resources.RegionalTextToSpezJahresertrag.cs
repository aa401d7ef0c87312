namespace QuareTix.PV.Main.Properties {
    using Protection;
    
    
    public partial class Resources {
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für Polen, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalText_Polen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213226), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für Deutschland, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextDeutschland {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213272), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextGeneral {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213328), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für Italien, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextItaly {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213376), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für Österreich, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextÖsterreich {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213420), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für die Schweiz, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextSchweiz {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213474), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für UK, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextUK {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213522), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Veränderungen in den Regionalen Einstellungen für USA, wie z.B. Symbole, Zahlen- und Währungsformate usw., beschreibt.
        /// </summary>
        public static string RS_RegionalTextUSA {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213560), resourceCulture);
            }
        }
        
        public static string RS_RegistrierungLoeschenAbfrage {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213600), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Relatives Maximum des Dimensionierungsfaktors beschreibt.
        /// </summary>
        public static string RS_RelativesMaximumDesDimensionierungsfaktors {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213666), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Relatives Minimum des Dimensionierungsfaktors beschreibt.
        /// </summary>
        public static string RS_RelativesMinimumDesDimensionierungsfaktors {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213760), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rendite beschreibt.
        /// </summary>
        public static string RS_Rendite {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213854), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rendite auf Fremdkapital beschreibt.
        /// </summary>
        public static string RS_RenditeAufFremdkapital {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213878), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rentabilität beschreibt.
        /// </summary>
        public static string RS_Rentabilitaet {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213932), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DB zurücksetzen beschreibt.
        /// </summary>
        public static string RS_ResetDB {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213968), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Setzen Sie bitte die Optionen zurück beschreibt.
        /// </summary>
        public static string RS_ResetOptionsPlease {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(213992), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Aufgrund der Neuinstallation des Programms liegen möglicherweise andere Standard-Werte für einige Optionen vor. Setzen Sie die Optionen bitte auf den Standard zurück. beschreibt.
        /// </summary>
        public static string RS_ResetOptionsText {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214038), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Resultierende Nennspannung beschreibt.
        /// </summary>
        public static string RS_ResultierendeNennspannung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214080), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Von &gt;GE&lt; durch Batterie gedeckt beschreibt.
        /// </summary>
        public static string RS_Results_GedecktDurchBatterie {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214140), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Von &gt;GE&lt; durch Netz gedeckt beschreibt.
        /// </summary>
        public static string RS_Results_GedecktDurchNetz {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214206), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Von &gt;GE&lt; durch PV gedeckt beschreibt.
        /// </summary>
        public static string RS_Results_GedecktDurchPV {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214264), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Von &gt;GE&lt; durch Zusatzgenerator gedeckt beschreibt.
        /// </summary>
        public static string RS_Results_GedecktDurchZusatzgenerator {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214318), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sachnummer beschreibt.
        /// </summary>
        public static string RS_Sachnummer {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214398), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sammelleitung beschreibt.
        /// </summary>
        public static string RS_Sammelleitung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214428), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schalter beschreibt.
        /// </summary>
        public static string RS_Schalter {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214464), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schaltplan beschreibt.
        /// </summary>
        public static string RS_Schaltplan {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214490), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schieflast beschreibt.
        /// </summary>
        public static string RS_Schieflast {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214520), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schieflastwert beschreibt.
        /// </summary>
        public static string RS_Schieflastwert {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214550), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schlechtester Monat beschreibt.
        /// </summary>
        public static string RS_SchlechtesterMonat {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214588), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schließen beschreibt.
        /// </summary>
        public static string RS_Schliessen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214634), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schornstein beschreibt.
        /// </summary>
        public static string RS_Schornstein {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214664), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schwarz beschreibt.
        /// </summary>
        public static string RS_Schwarz {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214696), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Schwarzmatt beschreibt.
        /// </summary>
        public static string RS_Schwarzmatt {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214720), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Screenshots beschreibt.
        /// </summary>
        public static string RS_Screenshots {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214752), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Seite beschreibt.
        /// </summary>
        public static string RS_Seite {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214784), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Seitenwechsel auf Weiter nicht erlaubt beschreibt.
        /// </summary>
        public static string RS_SeitenwechselNichtErlaubt {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214804), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Selbstentladung beschreibt.
        /// </summary>
        public static string RS_Selbstentladung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214864), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Semikolon beschreibt.
        /// </summary>
        public static string RS_Semikolon {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214904), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die sep beschreibt.
        /// </summary>
        public static string RS_Sep {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214932), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Seriennummer beschreibt.
        /// </summary>
        public static string RS_Seriennummer {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214948), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sicherung beschreibt.
        /// </summary>
        public static string RS_Sicherung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(214982), resourceCulture);
            }
        }
        
        public static string RS_SieHabenDiePVModulparameterVeraendertBittePruefenSieNochmalDieBelegungDerDachflaeche {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215010), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sie haben mehrere Modulflächen in Photo-Plan besitzen.\r\nBitte wählen Sie nun eine Nummer, die zur gewünschte Fläche gehört.\r\n\r\nAchtung: \r\nDieser Schritt kann nicht rückgängig gemacht werden! beschreibt.
        /// </summary>
        public static string RS_SieHabenMehrereModulflaEchenInPhotoPlan {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215188), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Simulation beschreibt.
        /// </summary>
        public static string RS_Simulation {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215276), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Simulation wurde durch den Anwender abgebrochen beschreibt.
        /// </summary>
        public static string RS_Simulation_Abgebrochen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215306), resourceCulture);
            }
        }
        
        public static string RS_SimulationNichtErlaubt {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215360), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Simulationsergebnisse beschreibt.
        /// </summary>
        public static string RS_Simulationsergebnisse {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215414), resourceCulture);
            }
        }
        
        public static string RS_SimulationsFehler {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215466), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Simulationsparameter beschreibt.
        /// </summary>
        public static string RS_Simulationsparameter {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215510), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bitte überprüfen Sie das Eingabefeld unten, da die Eingabe der Daten zu keinem realistischen Ergebnis führt! beschreibt.
        /// </summary>
        public static string RS_SinnvolleEingabe {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215560), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SMA_OffGrid PV beschreibt.
        /// </summary>
        public static string RS_SMA_OffGridPv {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215602), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SMA_OffGrid System beschreibt.
        /// </summary>
        public static string RS_SMA_OffGridSystem {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215638), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SOC beschreibt.
        /// </summary>
        public static string RS_SOC {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215682), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SOH beschreibt.
        /// </summary>
        public static string RS_SOH {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215698), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Solare Deckungsrate beschreibt.
        /// </summary>
        public static string RS_SolareDeckungsrate {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215714), resourceCulture);
            }
        }
        
        public static string RS_SolareDeckungsrateModulanzahlBegrenzung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215760), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Solarer Ertrag beschreibt.
        /// </summary>
        public static string RS_SolarErtrag {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215848), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Solargenerator beschreibt.
        /// </summary>
        public static string RS_Solargenerator {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215880), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Solarmodule beschreibt.
        /// </summary>
        public static string RS_Solarmodule {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215918), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sonnenstand (Tages- und Nachtgleiche) beschreibt.
        /// </summary>
        public static string RS_Sonnenstand_TagesNachtgleiche {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(215950), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sonstige Erlöse/Einsparungen beschreibt.
        /// </summary>
        public static string RS_SonstigeErlöseEinsparungen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216018), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sonstige Kosten beschreibt.
        /// </summary>
        public static string RS_SonstigeKosten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216080), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spannung bei G und T beschreibt.
        /// </summary>
        public static string RS_SpannungBeiGundT {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216118), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spannung MPP Tracker beschreibt.
        /// </summary>
        public static string RS_SpannungMPPTracker {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216160), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Speicher reicht nicht aus beschreibt.
        /// </summary>
        public static string RS_Speicher_reicht_nicht_aus {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216206), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Speichern beschreibt.
        /// </summary>
        public static string RS_Speichern {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216266), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Speichern als Docx beschreibt.
        /// </summary>
        public static string RS_SpeichernAlsDocx {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216294), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Speichern und Schließen beschreibt.
        /// </summary>
        public static string RS_SpeichernUndSchliesen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216336), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Speichern unter beschreibt.
        /// </summary>
        public static string RS_SpeichernUnter {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216388), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sperrbereich beschreibt.
        /// </summary>
        public static string RS_Sperrbereich {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216426), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezielle Auslegungsregel beschreibt.
        /// </summary>
        public static string RS_Spezielle_Auslegungsregel {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216460), resourceCulture);
            }
        }
        
        public static string RS_SpezielleAuslegungsregelWarnung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216520), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische CO2 Einsparung durch PV beschreibt.
        /// </summary>
        public static string RS_SpezifischeCO2EinsparungdurchPV {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216592), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Eigenverbrauchsabgabe beschreibt.
        /// </summary>
        public static string RS_SpezifischeEigenverbrauchsabgabe {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216664), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Eigenverbrauchssteuer beschreibt.
        /// </summary>
        public static string RS_SpezifischeEigenverbrauchssteuer {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216738), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Eigenverbrauchsumlage beschreibt.
        /// </summary>
        public static string RS_SpezifischeEigenverbrauchsumlage {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216812), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Eigenverbrauchsvergütung beschreibt.
        /// </summary>
        public static string RS_SpezifischeEigenverbrauchsverguetung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216886), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Einspeisevergütung beschreibt.
        /// </summary>
        public static string RS_SpezifischeEinspeiseverguetung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(216968), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Grundvergütung beschreibt.
        /// </summary>
        public static string RS_SpezifischeGrundverguetung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217038), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Kosten beschreibt.
        /// </summary>
        public static string RS_SpezifischeKosten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217100), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spezifische Stromvergütung beschreibt.
        /// </summary>
        public static string RS_SpezifischeStromverguetung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217144), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spez. Jahresertrag beschreibt.
        /// </summary>
        public static string RS_SpezJahresertrag {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217206), resourceCulture);
            }
        }
    }
}
