namespace QuareTix.PV.Calculation.Properties {
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // mit Hilfe eines Tools wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die .ResX-Datei und führen dann ResGen
    // mit der /str Option erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    internal class Resource {
        private static global::System.Resources.ResourceManager resourceMan;
        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resource() {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("QuareTix.PV.Calculation.Properties.Resource", typeof(Resource).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 1-Personenhaushalt ähnelt.
        /// </summary>
        internal static string RS_1Personenhaushalt {
            get {
                return ResourceManager.GetString("RS_1Personenhaushalt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 2-Personenhaushalt ähnelt.
        /// </summary>
        internal static string RS_2Personenhaushalt {
            get {
                return ResourceManager.GetString("RS_2Personenhaushalt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 2 Personen mit 2 Kindern ähnelt.
        /// </summary>
        internal static string RS_2PersonenMit2Kindern {
            get {
                return ResourceManager.GetString("RS_2PersonenMit2Kindern", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 2 Personen mit einem Kind ähnelt.
        /// </summary>
        internal static string RS_2PersonenMitEinemKind {
            get {
                return ResourceManager.GetString("RS_2PersonenMitEinemKind", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Abendgaststätten ähnelt.
        /// </summary>
        internal static string RS_Abendgaststätten {
            get {
                return ResourceManager.GetString("RS_Abendgaststätten", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anlagenart ähnelt.
        /// </summary>
        internal static string RS_Anlagenart {
            get {
                return ResourceManager.GetString("RS_Anlagenart", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Autobatterie ähnelt.
        /// </summary>
        internal static string RS_Autobatterie {
            get {
                return ResourceManager.GetString("RS_Autobatterie", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Der Innenwiderstand der meisten Batterien liegt zwischen 0,025 und 0,05 Ohm ähnelt.
        /// </summary>
        internal static string RS_BattVerification_InnenwiderstandZuGross {
            get {
                return ResourceManager.GetString("RS_BattVerification_InnenwiderstandZuGross", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Innenwiderstände der meisten Batterien liegen im Bereich von 0,0025 bis 0,005 Ohm ähnelt.
        /// </summary>
        internal static string RS_BattVerification_InnenwiderstandZuKlein {
            get {
                return ResourceManager.GetString("RS_BattVerification_InnenwiderstandZuKlein", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bei Parallelschaltungen von Batterien dürfen die Kapazitätswerte der Einzelbatterien nicht kleiner sein als bei den Angaben im Blatt DATA_IN_0. ähnelt.
        /// </summary>
        internal static string RS_BattVerification_KapazitaetenNichtKleiner {
            get {
                return ResourceManager.GetString("RS_BattVerification_KapazitaetenNichtKleiner", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es muss eine EXAKTE Abhängigkeit des Tiefentladewertes von der Zeit und dem Strom angegeben werden.
        ///Fehlen die Werte oder liegen im Batterienbetrieb die Werte außerhalb des angegebenen Intervalls,
        ///wird der Tiefentladewert bzw. seine Auswirkungen auf andere Profilwerte NICHT
        ///modifiziert. ähnelt.
        /// </summary>
        internal static string RS_BattVerification_KapazitaetsverlaufUngueltig {
            get {
                return ResourceManager.GetString("RS_BattVerification_KapazitaetsverlaufUngueltig", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beispiel: Bei Blei/Säure- Batterien sind Selbstentladungsraten bis zu 3% pro Monat echt; Bleiakkumulatoren sind in aller Regel aber besser. 0,6% pro Monat wäre im guten Mittel. ähnelt.
        /// </summary>
        internal static string RS_BattVerification_SelbstentladungZuGross {
            get {
                return ResourceManager.GetString("RS_BattVerification_SelbstentladungZuGross", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Selbstentladung ist zu klein angenommen! ähnelt.
        /// </summary>
        internal static string RS_BattVerification_SelbstentladungZuKlein {
            get {
                return ResourceManager.GetString("RS_BattVerification_SelbstentladungZuKlein", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Die Zellspannung ist nur von den Blei/Säure- und Ni/Cd- Batterien genau bekannt. ähnelt.
        /// </summary>
        internal static string RS_BattVerification_Zellspannung {
            get {
                return ResourceManager.GetString("RS_BattVerification_Zellspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Blei-Säure ähnelt.
        /// </summary>
        internal static string RS_Blei_Saeure {
            get {
                return ResourceManager.GetString("RS_Blei_Saeure", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DegressiveAbschreibung ähnelt.
        /// </summary>
        internal static string RS_DegressiveAbschreibung {
            get {
                return ResourceManager.GetString("RS_DegressiveAbschreibung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DerInvestitionenProJahr ähnelt.
        /// </summary>
        internal static string RS_DerInvestitionenProJahr {
            get {
                return ResourceManager.GetString("RS_DerInvestitionenProJahr", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DerInvestitionenStandard ähnelt.
        /// </summary>
        internal static string RS_DerInvestitionenStandard {
            get {
                return ResourceManager.GetString("RS_DerInvestitionenStandard", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DieBatteriekapazitaetenKoennenNicht0Sein ähnelt.
        /// </summary>
        internal static string RS_DieBatteriekapazitaetenKoennenNicht0Sein {
            get {
                return ResourceManager.GetString("RS_DieBatteriekapazitaetenKoennenNicht0Sein", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die EEG2009_Gebaeude_Eta ähnelt.
        /// </summary>
        internal static string RS_EEG2009GebaeudeEta {
            get {
                return ResourceManager.GetString("RS_EEG2009GebaeudeEta", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eigener_Datensatz ähnelt.
        /// </summary>
        internal static string RS_Eigener_Datensatz {
            get {
                return ResourceManager.GetString("RS_Eigener_Datensatz", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Energieversorger ähnelt.
        /// </summary>
        internal static string RS_Energieversorger {
            get {
                return ResourceManager.GetString("RS_Energieversorger", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fuellfaktor ähnelt.
        /// </summary>
        internal static string RS_Fuellfaktor {
            get {
                return ResourceManager.GetString("RS_Fuellfaktor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fuellfaktor_bei_Teillast ähnelt.
        /// </summary>
        internal static string RS_Fuellfaktor_bei_Teillast {
            get {
                return ResourceManager.GetString("RS_Fuellfaktor_bei_Teillast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die G1 ähnelt.
        /// </summary>
        internal static string RS_G1 {
            get {
                return ResourceManager.GetString("RS_G1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die G2 ähnelt.
        /// </summary>
        internal static string RS_G2 {
            get {
                return ResourceManager.GetString("RS_G2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die G3 ähnelt.
        /// </summary>
        internal static string RS_G3 {
            get {
                return ResourceManager.GetString("RS_G3", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die G4 ähnelt.
        /// </summary>
        internal static string RS_G4 {
            get {
                return ResourceManager.GetString("RS_G4", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die G5 ähnelt.
        /// </summary>
        internal static string RS_G5 {
            get {
                return ResourceManager.GetString("RS_G5", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die G6 ähnelt.
        /// </summary>
        internal static string RS_G6 {
            get {
                return ResourceManager.GetString("RS_G6", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Geschlossen_Elektroly ähnelt.
        /// </summary>
        internal static string RS_Geschlossen_Elektroly {
            get {
                return ResourceManager.GetString("RS_Geschlossen_Elektroly", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die GeschlossenUmwaelzung ähnelt.
        /// </summary>
        internal static string RS_GeschlossenUmwaelzung {
            get {
                return ResourceManager.GetString("RS_GeschlossenUmwaelzung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gitterplatte ähnelt.
        /// </summary>
        internal static string RS_Gitterplatte {
            get {
                return ResourceManager.GetString("RS_Gitterplatte", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die GO ähnelt.
        /// </summary>
        internal static string RS_GO {
            get {
                return ResourceManager.GetString("RS_GO", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gueltig_ab ähnelt.
        /// </summary>
        internal static string RS_Gueltig_ab {
            get {
                return ResourceManager.GetString("RS_Gueltig_ab", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die H0 ähnelt.
        /// </summary>
        internal static string RS_H0 {
            get {
                return ResourceManager.GetString("RS_H0", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Installationsart ähnelt.
        /// </summary>
        internal static string RS_Installationsart {
            get {
                return ResourceManager.GetString("RS_Installationsart", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die InvestitionenProJahr ähnelt.
        /// </summary>
        internal static string RS_InvestitionenProJahr {
            get {
                return ResourceManager.GetString("RS_InvestitionenProJahr", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Jahr ähnelt.
        /// </summary>
        internal static string RS_Jahr {
            get {
                return ResourceManager.GetString("RS_Jahr", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Klaeranlagen ähnelt.
        /// </summary>
        internal static string RS_Klaeranlagen {
            get {
                return ResourceManager.GetString("RS_Klaeranlagen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die kWp ähnelt.
        /// </summary>
        internal static string RS_kWp {
            get {
                return ResourceManager.GetString("RS_kWp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die L0 ähnelt.
        /// </summary>
        internal static string RS_L0 {
            get {
                return ResourceManager.GetString("RS_L0", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die L1 ähnelt.
        /// </summary>
        internal static string RS_L1 {
            get {
                return ResourceManager.GetString("RS_L1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die L1_und_L2 ähnelt.
        /// </summary>
        internal static string RS_L1_und_L2 {
            get {
                return ResourceManager.GetString("RS_L1_und_L2", resourceCulture);
            }
        }

        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die L2 ähnelt.
        /// </summary>
        internal static string RS_L2 {
            get {
                return ResourceManager.GetString("RS_L2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Laden_Friseur ähnelt.
        /// </summary>
        internal static string RS_Laden_Friseur {
            get {
                return ResourceManager.GetString("RS_Laden_Friseur", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Land ähnelt.
        /// </summary>
        internal static string RS_Land {
            get {
                return ResourceManager.GetString("RS_Land", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Landesweit ähnelt.
        /// </summary>
        internal static string RS_Landesweit {
            get {
                return ResourceManager.GetString("RS_Landesweit", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Landwirtschaftsbetriebe ähnelt.
        /// </summary>
        internal static string RS_Landwirtschaftsbetriebe {
            get {
                return ResourceManager.GetString("RS_Landwirtschaftsbetriebe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Letzte_Aktualisierung ähnelt.
        /// </summary>
        internal static string RS_Letzte_Aktualisierung {
            get {
                return ResourceManager.GetString("RS_Letzte_Aktualisierung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die LineareAbschreibung ähnelt.
        /// </summary>
        internal static string RS_LineareAbschreibung {
            get {
                return ResourceManager.GetString("RS_LineareAbschreibung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die mit_Backstube ähnelt.
        /// </summary>
        internal static string RS_mit_Backstube {
            get {
                return ResourceManager.GetString("RS_mit_Backstube", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Monat ähnelt.
        /// </summary>
        internal static string RS_Monat {
            get {
                return ResourceManager.GetString("RS_Monat", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Name ähnelt.
        /// </summary>
        internal static string RS_Name {
            get {
                return ResourceManager.GetString("RS_Name", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nebenerwerbsviehzucht ähnelt.
        /// </summary>
        internal static string RS_Nebenerwerbsviehzucht {
            get {
                return ResourceManager.GetString("RS_Nebenerwerbsviehzucht", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neuer_Tarif ähnelt.
        /// </summary>
        internal static string RS_Neuer_Tarif {
            get {
                return ResourceManager.GetString("RS_Neuer_Tarif", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ni-Cd ähnelt.
        /// </summary>
        internal static string RS_Ni_Cd {
            get {
                return ResourceManager.GetString("RS_Ni_Cd", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Normjahr_2011 ähnelt.
        /// </summary>
        internal static string RS_Normjahr_2011 {
            get {
                return ResourceManager.GetString("RS_Normjahr_2011", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ort ähnelt.
        /// </summary>
        internal static string RS_Ort {
            get {
                return ResourceManager.GetString("RS_Ort", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Panzerplatte ähnelt.
        /// </summary>
        internal static string RS_Panzerplatte {
            get {
                return ResourceManager.GetString("RS_Panzerplatte", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Pro_Jahr ähnelt.
        /// </summary>
        internal static string RS_Pro_Jahr {
            get {
                return ResourceManager.GetString("RS_Pro_Jahr", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die pro_kWp ähnelt.
        /// </summary>
        internal static string RS_pro_kWp {
            get {
                return ResourceManager.GetString("RS_pro_kWp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Profile_G1_G6 ähnelt.
        /// </summary>
        internal static string RS_Profile_G1_G6 {
            get {
                return ResourceManager.GetString("RS_Profile_G1_G6", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rentabilitaet ähnelt.
        /// </summary>
        internal static string RS_Rentabilitaet {
            get {
                return ResourceManager.GetString("RS_Rentabilitaet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Solarbatterie ähnelt.
        /// </summary>
        internal static string RS_Solarbatterie {
            get {
                return ResourceManager.GetString("RS_Solarbatterie", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stadt ähnelt.
        /// </summary>
        internal static string RS_Stadt {
            get {
                return ResourceManager.GetString("RS_Stadt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die StationaerGeschlossen ähnelt.
        /// </summary>
        internal static string RS_StationaerGeschlossen {
            get {
                return ResourceManager.GetString("RS_StationaerGeschlossen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Teillastwerte_Aus_den_STC_Werten ähnelt.
        /// </summary>
        internal static string RS_Teillastwerte_Aus_den_STC_Werten {
            get {
                return ResourceManager.GetString("RS_Teillastwerte_Aus_den_STC_Werten", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die UeberprufenEuro ähnelt.
        /// </summary>
        internal static string RS_UeberprufenEuro {
            get {
                return ResourceManager.GetString("RS_UeberprufenEuro", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die UeberprufenMax ähnelt.
        /// </summary>
        internal static string RS_UeberprufenMax {
            get {
                return ResourceManager.GetString("RS_UeberprufenMax", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die UeberprufenMin ähnelt.
        /// </summary>
        internal static string RS_UeberprufenMin {
            get {
                return ResourceManager.GetString("RS_UeberprufenMin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die UeberprufenMinMax ähnelt.
        /// </summary>
        internal static string RS_UeberprufenMinMax {
            get {
                return ResourceManager.GetString("RS_UeberprufenMinMax", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verbrauchsart ähnelt.
        /// </summary>
        internal static string RS_Verbrauchsart {
            get {
                return ResourceManager.GetString("RS_Verbrauchsart", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die VerschlossenGel ähnelt.
        /// </summary>
        internal static string RS_VerschlossenGel {
            get {
                return ResourceManager.GetString("RS_VerschlossenGel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verwaltungseinrichtungen ähnelt.
        /// </summary>
        internal static string RS_Verwaltungseinrichtungen {
            get {
                return ResourceManager.GetString("RS_Verwaltungseinrichtungen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wärmepumpe ähnelt.
        /// </summary>
        internal static string RS_Wärmepumpe {
            get {
                return ResourceManager.GetString("RS_Wärmepumpe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die zB_Kinos ähnelt.
        /// </summary>
        internal static string RS_zB_Kinos {
            get {
                return ResourceManager.GetString("RS_zB_Kinos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die * ähnelt.
        /// </summary>
        internal static string RS_WKK {
            get {
                return ResourceManager.GetString("RS_WKK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die € ähnelt.
        /// </summary>
        internal static string RS_Euro {
            get {
                return ResourceManager.GetString("RS_Euro", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die % ähnelt.
        /// </summary>
        internal static string RS_Prozent {
            get {
                return ResourceManager.GetString("RS_Prozent", resourceCulture);
            }
        }
    }
}
