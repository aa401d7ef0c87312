namespace QuareTix.PV.Contracts
{
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder-Klasse automatisch generiert.
    // Ändern Sie die Datei nicht direkt. Verwenden Sie zum Hinzufügen bzw. Entfernen von Mitgliedern das ResGen-Tool oder aber
    // das VSResGen-Tool.
#pragma warning disable 1591

    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    internal class Resource {
        
        /// <summary>
        /// Created on the first read of ResourceManager and reused for every later lookup. Each
        /// property below goes through the getter, never through this field directly.
        /// </summary>
        private static global::System.Resources.ResourceManager resourceMan;
        
        /// <summary>
        /// Null until Culture is set. While it stays null, GetString falls back to the current
        /// thread's CurrentUICulture, so each thread can get text in a different language.
        /// </summary>
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resource()
        {
        }
        
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                // The check-then-assign is not locked. Two threads hitting it together may each
                // build a manager; the last assignment wins. Both instances point at the same
                // embedded resources, so lookups return the same strings either way.
                if (object.ReferenceEquals(resourceMan, null)) {
                    // The base name must match the manifest name of the embedded .resources file,
                    // which is the default namespace plus the .resx file name. If the namespace or
                    // file is renamed and this string is not updated, every lookup throws
                    // MissingManifestResourceException.
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("QuareTix.PV.Contracts.Resource", typeof(Resource).Assembly);
                    // The new instance goes into a local first, so the field is only ever null or
                    // fully constructed, never partly set up.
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
                // Only later lookups are affected. A string already read and stored by a caller
                // keeps its old language.
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kurzschlussstrom bei Teillast ähnelt.
        /// </summary>
        internal static string KurzschlussstromBeiTeillast {
            get {
                // The key is matched against the .resx entry name exactly, and case matters. A key
                // missing from both the chosen culture and the neutral resources returns null, not
                // an exception, so callers that format or concatenate the result must allow for
                // null. Unlike every other key here, this one has no RS_ prefix.
                return ResourceManager.GetString("KurzschlussstromBeiTeillast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Absorptionskoeffizient ähnelt.
        /// </summary>
        internal static string RS_Absorptionskoeffizient {
            get {
                return ResourceManager.GetString("RS_Absorptionskoeffizient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC Dauerleistung bei 25 °C ähnelt.
        /// </summary>
        internal static string RS_AC_Dauerleistung25 {
            get {
                return ResourceManager.GetString("RS_AC_Dauerleistung25", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC Leistung bei 25 °C ähnelt.
        /// </summary>
        internal static string RS_AC_Leistung25 {
            get {
                return ResourceManager.GetString("RS_AC_Leistung25", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC Leistung in 60 Minuten ähnelt.
        /// </summary>
        internal static string RS_AC_Leistung60min {
            get {
                return ResourceManager.GetString("RS_AC_Leistung60min", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC Nennpannung ähnelt.
        /// </summary>
        internal static string RS_AC_Nennpannung {
            get {
                return ResourceManager.GetString("RS_AC_Nennpannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC Nennstrom ähnelt.
        /// </summary>
        internal static string RS_AC_Nennstrom {
            get {
                return ResourceManager.GetString("RS_AC_Nennstrom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC Spitzenleistung ähnelt.
        /// </summary>
        internal static string RS_AC_Spitzenleistung {
            get {
                return ResourceManager.GetString("RS_AC_Spitzenleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die AC-Nennleistung ähnelt.
        /// </summary>
        internal static string RS_ACNennleistung {
            get {
                return ResourceManager.GetString("RS_ACNennleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Änderung des Wirkungsgrades bei Abweichung der Eingangsspannung von der Nennspannung ähnelt.
        /// </summary>
        internal static string RS_AenderungDesWirkungsgradesBeiAbweichungDerEingangsspannungVonDerNennspannung {
            get {
                return ResourceManager.GetString("RS_AenderungDesWirkungsgradesBeiAbweichungDerEingangsspannungVonDerNennspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Änderungsdatum ähnelt.
        /// </summary>
        internal static string RS_Aenderungsdatum {
            get {
                return ResourceManager.GetString("RS_Aenderungsdatum", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl Bypass-Dioden ähnelt.
        /// </summary>
        internal static string RS_Anzahl_Bypass_Dioden {
            get {
                return ResourceManager.GetString("RS_Anzahl_Bypass_Dioden", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl Einspeisephasen ähnelt.
        /// </summary>
        internal static string RS_Anzahl_Einspeisephasen {
            get {
                return ResourceManager.GetString("RS_Anzahl_Einspeisephasen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl Platten pro Zelle ähnelt.
        /// </summary>
        internal static string RS_Anzahl_Platten_pro_Zelle {
            get {
                return ResourceManager.GetString("RS_Anzahl_Platten_pro_Zelle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl Zellen in Reihe ähnelt.
        /// </summary>
        internal static string RS_Anzahl_Zellen_in_Reihe {
            get {
                return ResourceManager.GetString("RS_Anzahl_Zellen_in_Reihe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl DC-Eingänge ähnelt.
        /// </summary>
        internal static string RS_AnzahlDCEingaenge {
            get {
                return ResourceManager.GetString("RS_AnzahlDCEingaenge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl Einspeisephasen ähnelt.
        /// </summary>
        internal static string RS_AnzahlEinspeisephasen {
            // This key is separate from RS_Anzahl_Einspeisephasen. Both carry the same neutral
            // text, but the two entries can differ in each culture's .resx, so changing one does
            // not change the other.
            get {
                return ResourceManager.GetString("RS_AnzahlEinspeisephasen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl MPP-Tracker ähnelt.
        /// </summary>
        internal static string RS_AnzahlMPPTracker {
            get {
                return ResourceManager.GetString("RS_AnzahlMPPTracker", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Anzahl Zellen ähnelt.
        /// </summary>
        internal static string rs_AnzahlZellen {
            // The key really starts with lowercase "rs_". Because GetString is case-sensitive by
            // default, changing it to "RS_AnzahlZellen" in either this string or the .resx alone
            // makes the lookup return null.
            get {
                return ResourceManager.GetString("rs_AnzahlZellen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Apex ähnelt.
        /// </summary>
        internal static string RS_Apex {
            get {
                return ResourceManager.GetString("RS_Apex", resourceCulture);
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
        ///   Sucht eine lokalisierte Zeichenfolge, die Batterien ähnelt.
        /// </summary>
        internal static string RS_Batterien {
            get {
                return ResourceManager.GetString("RS_Batterien", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Batterienennspannung ähnelt.
        /// </summary>
        internal static string RS_Batterienennspannung {
            get {
                return ResourceManager.GetString("RS_Batterienennspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Batteriesystem ähnelt.
        /// </summary>
        internal static string RS_Batteriesystem {
            get {
                return ResourceManager.GetString("RS_Batteriesystem", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Batteriewechselrichter ähnelt.
        /// </summary>
        internal static string RS_Batteriewechselrichter {
            get {
                return ResourceManager.GetString("RS_Batteriewechselrichter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bauart ähnelt.
        /// </summary>
        internal static string RS_Bauart {
            get {
                return ResourceManager.GetString("RS_Bauart", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Bezugstarif ähnelt.
        /// </summary>
        internal static string RS_Bezugstarif {
            get {
                return ResourceManager.GetString("RS_Bezugstarif", resourceCulture);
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
        ///   Sucht eine lokalisierte Zeichenfolge, die Breite ähnelt.
        /// </summary>
        internal static string RS_Breite {
            get {
                return ResourceManager.GetString("RS_Breite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Brennstoff ähnelt.
        /// </summary>
        internal static string RS_Brennstoff {
            get {
                return ResourceManager.GetString("RS_Brennstoff", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die CdTe ähnelt.
        /// </summary>
        internal static string RS_CdTe {
            get {
                return ResourceManager.GetString("RS_CdTe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die CIS ähnelt.
        /// </summary>
        internal static string RS_CIS {
            get {
                return ResourceManager.GetString("RS_CIS", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Dauerleistung ähnelt.
        /// </summary>
        internal static string RS_Dauerleistung {
            get {
                return ResourceManager.GetString("RS_Dauerleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DC-Nennleistung ähnelt.
        /// </summary>
        internal static string RS_DCNennleistung {
            get {
                return ResourceManager.GetString("RS_DCNennleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DC-Nennspannung ähnelt.
        /// </summary>
        internal static string RS_DCNennspannung {
            get {
                return ResourceManager.GetString("RS_DCNennspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die DC-Nennstrom ähnelt.
        /// </summary>
        internal static string RS_DCNennstrom {
            get {
                return ResourceManager.GetString("RS_DCNennstrom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Diesel ähnelt.
        /// </summary>
        internal static string RS_Diesel {
            get {
                return ResourceManager.GetString("RS_Diesel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die EFG ähnelt.
        /// </summary>
        internal static string RS_EFG {
            get {
                return ResourceManager.GetString("RS_EFG", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eigener Datensatz ähnelt.
        /// </summary>
        internal static string RS_EigenerDatensatz {
            get {
                return ResourceManager.GetString("RS_EigenerDatensatz", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eigenverbrauch (Standby) ähnelt.
        /// </summary>
        internal static string RS_Eigenverbrauch__Standby_ {
            get {
                return ResourceManager.GetString("RS_Eigenverbrauch__Standby_", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Eigenverbrauch ohne Last ähnelt.
        /// </summary>
        internal static string RS_Eigenverbrauch_ohne_Last {
            get {
                return ResourceManager.GetString("RS_Eigenverbrauch_ohne_Last", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einsatz dreiphaisg möglich ähnelt.
        /// </summary>
        internal static string RS_EinsatzDreiphaisgMoeglich {
            get {
                return ResourceManager.GetString("RS_EinsatzDreiphaisgMoeglich", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einsatz einphasig möglich ähnelt.
        /// </summary>
        internal static string RS_EinsatzEinphasigMoeglich {
            get {
                return ResourceManager.GetString("RS_EinsatzEinphasigMoeglich", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einsatz zweiphaisg möglich ähnelt.
        /// </summary>
        internal static string RS_EinsatzZweiphaisgMoeglich {
            get {
                return ResourceManager.GetString("RS_EinsatzZweiphaisgMoeglich", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einspeisetarif ähnelt.
        /// </summary>
        internal static string RS_Einspeisetarif {
            get {
                return ResourceManager.GetString("RS_Einspeisetarif", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einspeisung ab ähnelt.
        /// </summary>
        internal static string RS_EinspeisungAb {
            get {
                return ResourceManager.GetString("RS_EinspeisungAb", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Einstrahlung ähnelt.
        /// </summary>
        internal static string RS_Einstrahlung {
            get {
                return ResourceManager.GetString("RS_Einstrahlung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Emissionskoeffizient ähnelt.
        /// </summary>
        internal static string RS_Emissionskoeffizient {
            get {
                return ResourceManager.GetString("RS_Emissionskoeffizient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Entladewirkungsgrad ähnelt.
        /// </summary>
        internal static string RS_Entladewirkungsgrad {
            get {
                return ResourceManager.GetString("RS_Entladewirkungsgrad", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Entladezyklen ähnelt.
        /// </summary>
        internal static string RS_Entladezyklen {
            get {
                return ResourceManager.GetString("RS_Entladezyklen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erhöhung der Leerlaufspannung vor Stabilisierung ähnelt.
        /// </summary>
        internal static string RS_ErhoehungLeerlaufspannungVorStabilisierung {
            get {
                return ResourceManager.GetString("RS_ErhoehungLeerlaufspannungVorStabilisierung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die eta_DC_DC_Nenn ähnelt.
        /// </summary>
        internal static string RS_EtaDcDcNenn {
            get {
                return ResourceManager.GetString("RS_EtaDcDcNenn", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generatoren ähnelt.
        /// </summary>
        internal static string RS_Generatoren {
            get {
                return ResourceManager.GetString("RS_Generatoren", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gerahmt ähnelt.
        /// </summary>
        internal static string RS_Gerahmt {
            get {
                return ResourceManager.GetString("RS_Gerahmt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Geschlossen ähnelt.
        /// </summary>
        internal static string RS_Geschlossen {
            get {
                return ResourceManager.GetString("RS_Geschlossen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gewicht ähnelt.
        /// </summary>
        internal static string RS_Gewicht {
            get {
                return ResourceManager.GetString("RS_Gewicht", resourceCulture);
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
        ///   Sucht eine lokalisierte Zeichenfolge, die HIT ähnelt.
        /// </summary>
        internal static string RS_HIT {
            get {
                return ResourceManager.GetString("RS_HIT", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Höhe ähnelt.
        /// </summary>
        internal static string RS_Hoehe {
            get {
                return ResourceManager.GetString("RS_Hoehe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Innenwiderstand ähnelt.
        /// </summary>
        internal static string RS_Innenwiderstand {
            get {
                return ResourceManager.GetString("RS_Innenwiderstand", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Kurzschlussstrom ähnelt.
        /// </summary>
        internal static string RS_Kurzschlussstrom {
            get {
                return ResourceManager.GetString("RS_Kurzschlussstrom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ladewirkungsgrad ähnelt.
        /// </summary>
        internal static string RS_Ladewirkungsgrad {
            get {
                return ResourceManager.GetString("RS_Ladewirkungsgrad", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Länge ähnelt.
        /// </summary>
        internal static string RS_Laenge {
            get {
                return ResourceManager.GetString("RS_Laenge", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Leerlaufspannung ähnelt.
        /// </summary>
        internal static string RS_Leerlaufspannung {
            get {
                return ResourceManager.GetString("RS_Leerlaufspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Leerlaufspannung bei Teillast ähnelt.
        /// </summary>
        internal static string RS_LeerlaufspannungBeiTeillast {
            get {
                return ResourceManager.GetString("RS_LeerlaufspannungBeiTeillast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die LeistungsbereichAb20DerNennleistung ähnelt.
        /// </summary>
        internal static string RS_Leistungsbereich20DerNennleistung {
            // The key name and the property name differ here. The lookup uses
            // "RS_Leistungsbereich20DerNennleistung", not the longer wording in the summary, so
            // the .resx entry must carry exactly this name.
            get {
                return ResourceManager.GetString("RS_Leistungsbereich20DerNennleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die LeistungsbereichDerNennleistung ähnelt.
        /// </summary>
        internal static string RS_LeistungsbereichDerNennleistung {
            get {
                return ResourceManager.GetString("RS_LeistungsbereichDerNennleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Leistungskoeffizient ähnelt.
        /// </summary>
        internal static string RS_Leistungskoeffizient {
            get {
                return ResourceManager.GetString("RS_Leistungskoeffizient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Leistungstoleranz nach oben ähnelt.
        /// </summary>
        internal static string RS_LeistungstoleranzNachOben {
            get {
                return ResourceManager.GetString("RS_LeistungstoleranzNachOben", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Leistungstoleranz nach unten ähnelt.
        /// </summary>
        internal static string RS_LeistungstoleranzNachUnten {
            get {
                return ResourceManager.GetString("RS_LeistungstoleranzNachUnten", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die letzte Änderung ähnelt.
        /// </summary>
        internal static string RS_Letzte_Aenderung {
            get {
                return ResourceManager.GetString("RS_Letzte_Aenderung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Lieferbar ähnelt.
        /// </summary>
        internal static string RS_Lieferbar {
            get {
                return ResourceManager.GetString("RS_Lieferbar", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge mit der Adresse der Mantis-Benutzerverwaltung.
        /// </summary>
        internal static string RS_Mantis_URL {
            // This value is read through the same culture fallback as the labels, so a localized
            // .resx can supply a different address per culture. If no culture defines it, the
            // neutral value is used.
            get {
                return ResourceManager.GetString("RS_Mantis_URL", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max  AC Strom ähnelt.
        /// </summary>
        internal static string RS_Max__AC_Strom {
            get {
                return ResourceManager.GetString("RS_Max__AC_Strom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max  Batterienladestrom ähnelt.
        /// </summary>
        internal static string RS_Max__Batterienladestrom {
            get {
                return ResourceManager.GetString("RS_Max__Batterienladestrom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max  Batteriespannung ähnelt.
        /// </summary>
        internal static string RS_Max__Batteriespannung {
            get {
                return ResourceManager.GetString("RS_Max__Batteriespannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die MaxACLeistung ähnelt.
        /// </summary>
        internal static string RS_MaxACLeistung {
            get {
                return ResourceManager.GetString("RS_MaxACLeistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max DCLeistung ähnelt.
        /// </summary>
        internal static string RS_MaxDCLeistung {
            get {
                return ResourceManager.GetString("RS_MaxDCLeistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max Eingangsspannung ähnelt.
        /// </summary>
        internal static string RS_MaxEingangsspannung {
            get {
                return ResourceManager.GetString("RS_MaxEingangsspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max Eingangsstrom ähnelt.
        /// </summary>
        internal static string RS_MaxEingangsstrom {
            get {
                return ResourceManager.GetString("RS_MaxEingangsstrom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die MaxEingangsstromProMPPTracker ähnelt.
        /// </summary>
        internal static string RS_MaxEingangsstromProMPPTracker {
            get {
                return ResourceManager.GetString("RS_MaxEingangsstromProMPPTracker", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die MaxEmpfohlene Eingangsleistung pro MPPTracker ähnelt.
        /// </summary>
        internal static string RS_MaxEmpfohleneEingangsleistungProMPPTracker {
            get {
                return ResourceManager.GetString("RS_MaxEmpfohleneEingangsleistungProMPPTracker", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Maximale Anzahl Cluster ähnelt.
        /// </summary>
        internal static string RS_MaximaleAnzahlCluster {
            get {
                return ResourceManager.GetString("RS_MaximaleAnzahlCluster", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Maximale Anzahl einphasig ähnelt.
        /// </summary>
        internal static string RS_MaximaleAnzahlEinphasig {
            get {
                return ResourceManager.GetString("RS_MaximaleAnzahlEinphasig", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Maximale Anzahl zweiphasig ähnelt.
        /// </summary>
        internal static string RS_MaximaleAnzahlZweiphasig {
            get {
                return ResourceManager.GetString("RS_MaximaleAnzahlZweiphasig", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Maximale Systemspannung ähnelt.
        /// </summary>
        internal static string RS_MaximaleSystemspannung {
            get {
                return ResourceManager.GetString("RS_MaximaleSystemspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Max MPP-Spannung ähnelt.
        /// </summary>
        internal static string RS_MaxMPPSpannung {
            get {
                return ResourceManager.GetString("RS_MaxMPPSpannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Microcrystalline ähnelt.
        /// </summary>
        internal static string RS_Microcrystalline {
            get {
                return ResourceManager.GetString("RS_Microcrystalline", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Min  Batteriespannung ähnelt.
        /// </summary>
        internal static string RS_Min__Batteriespannung {
            get {
                return ResourceManager.GetString("RS_Min__Batteriespannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Min MPP-Spannung ähnelt.
        /// </summary>
        internal static string RS_MinMPPSpannung {
            get {
                return ResourceManager.GetString("RS_MinMPPSpannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die mit Trafo ähnelt.
        /// </summary>
        internal static string RS_Mit_Trafo {
            get {
                return ResourceManager.GetString("RS_Mit_Trafo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Modell ähnelt.
        /// </summary>
        internal static string RS_Modell {
            get {
                return ResourceManager.GetString("RS_Modell", resourceCulture);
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
        ///   Sucht eine lokalisierte Zeichenfolge, die Nachtverbrauch ähnelt.
        /// </summary>
        internal static string RS_Nachtverbrauch {
            get {
                return ResourceManager.GetString("RS_Nachtverbrauch", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nennkapzität ähnelt.
        /// </summary>
        internal static string RS_Nennkapzitaet {
            get {
                return ResourceManager.GetString("RS_Nennkapzitaet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nennleistung ähnelt.
        /// </summary>
        internal static string RS_Nennleistung {
            get {
                return ResourceManager.GetString("RS_Nennleistung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Nennspannung ähnelt.
        /// </summary>
        internal static string RS_Nennspannung {
            get {
                return ResourceManager.GetString("RS_Nennspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neuer Wechselrichter ähnelt.
        /// </summary>
        internal static string RS_NeuerWechselrichter {
            get {
                return ResourceManager.GetString("RS_NeuerWechselrichter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neues Lastprofil ähnelt.
        /// </summary>
        internal static string RS_Neues_Lastprofil {
            get {
                return ResourceManager.GetString("RS_Neues_Lastprofil", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neues PV-Modul ähnelt.
        /// </summary>
        internal static string RS_NeuesPVModul {
            get {
                return ResourceManager.GetString("RS_NeuesPVModul", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Neues Unternehmen ähnelt.
        /// </summary>
        internal static string RS_NeuesUnternehmen {
            get {
                return ResourceManager.GetString("RS_NeuesUnternehmen", resourceCulture);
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
        ///   Sucht eine lokalisierte Zeichenfolge, die Nur Trafowechselrichter geeignet ähnelt.
        /// </summary>
        internal static string RS_NurTrafoWechselrichterGeeignet {
            get {
                return ResourceManager.GetString("RS_NurTrafoWechselrichterGeeignet", resourceCulture);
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
        ///   Sucht eine lokalisierte Zeichenfolge, die Parallelwiderstand_Rp ähnelt.
        /// </summary>
        internal static string RS_Parallelwiderstand_Rp {
            get {
                return ResourceManager.GetString("RS_Parallelwiderstand_Rp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Parameter C1 ähnelt.
        /// </summary>
        internal static string RS_Parameter_Cs1 {
            // The property, key and summary refer to the parameter differently: "Cs1" in the
            // names, "C1" in the text. The lookup depends only on the literal key
            // "RS_Parameter_Cs1".
            get {
                return ResourceManager.GetString("RS_Parameter_Cs1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Photostrom ähnelt.
        /// </summary>
        internal static string RS_Photostrom {
            get {
                return ResourceManager.GetString("RS_Photostrom", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Photostrom_Parameter_C1 ähnelt.
        /// </summary>
        internal static string RS_Photostrom_Parameter_C1 {
            get {
                return ResourceManager.GetString("RS_Photostrom_Parameter_C1", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Photostrom_Parameter_C2 ähnelt.
        /// </summary>
        internal static string RS_Photostrom_Parameter_C2 {
            get {
                return ResourceManager.GetString("RS_Photostrom_Parameter_C2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die PV-Module ähnelt.
        /// </summary>
        internal static string RS_PVModule {
            get {
                return ResourceManager.GetString("RS_PVModule", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Rahmenbreite ähnelt.
        /// </summary>
        internal static string RS_Rahmenbreite {
            get {
                return ResourceManager.GetString("RS_Rahmenbreite", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ribbon ähnelt.
        /// </summary>
        internal static string RS_Ribbon {
            get {
                return ResourceManager.GetString("RS_Ribbon", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sättigungsstrom_Parameter_Cs2 ähnelt.
        /// </summary>
        internal static string RS_Sättiungsstrom_Parameter_Cs2 {
            get {
                // The key contains a non-ASCII "ä" and is spelled exactly as written. The .resx
                // entry must use the same characters, or the lookup returns null.
                return ResourceManager.GetString("RS_Sättiungsstrom_Parameter_Cs2", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Selbstentladung ähnelt.
        /// </summary>
        internal static string RS_Selbstentladung {
            get {
                return ResourceManager.GetString("RS_Selbstentladung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Serienwiderstand_Rs ähnelt.
        /// </summary>
        internal static string RS_Serienwiderstand_Rs {
            get {
                return ResourceManager.GetString("RS_Serienwiderstand_Rs", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SiAmorph ähnelt.
        /// </summary>
        internal static string RS_SiAmorph {
            get {
                return ResourceManager.GetString("RS_SiAmorph", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SiMonokristallin ähnelt.
        /// </summary>
        internal static string RS_SiMonokristallin {
            get {
                return ResourceManager.GetString("RS_SiMonokristallin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SiPolykristallin ähnelt.
        /// </summary>
        internal static string RS_SiPolykristallin {
            get {
                return ResourceManager.GetString("RS_SiPolykristallin", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die "Solarbatterie" ähnelt.
        /// </summary>
        internal static string RS_Solarbatterie {
            get {
                // The quotation marks in the summary are part of the stored neutral text. Callers
                // that add their own quotes will show them twice.
                return ResourceManager.GetString("RS_Solarbatterie", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Sonstiges ähnelt.
        /// </summary>
        internal static string RS_Sonstiges {
            get {
                return ResourceManager.GetString("RS_Sonstiges", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spannung im MPP ähnelt.
        /// </summary>
        internal static string RS_SpannungImMPP {
            get {
                return ResourceManager.GetString("RS_SpannungImMPP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SpannungImMPPBeiTeillast ähnelt.
        /// </summary>
        internal static string RS_SpannungImMPPBeiTeillast {
            get {
                return ResourceManager.GetString("RS_SpannungImMPPBeiTeillast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Spannungskoeffizient ähnelt.
        /// </summary>
        internal static string RS_Spannungskoeffizient {
            get {
                return ResourceManager.GetString("RS_Spannungskoeffizient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die SpezWärmekapazität ähnelt.
        /// </summary>
        internal static string RS_SpezWaermekapazitaet {
            get {
                return ResourceManager.GetString("RS_SpezWaermekapazitaet", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die StandardTeillastverhalten ähnelt.
        /// </summary>
        internal static string RS_StandardTeillastverhalten {
            get {
                return ResourceManager.GetString("RS_StandardTeillastverhalten", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die StandByVerbrauch ähnelt.
        /// </summary>
        internal static string RS_StandByVerbrauch {
            get {
                return ResourceManager.GetString("RS_StandByVerbrauch", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stationär ähnelt.
        /// </summary>
        internal static string RS_Stationaer {
            get {
                return ResourceManager.GetString("RS_Stationaer", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die strom im MPP ähnelt.
        /// </summary>
        internal static string RS_StromImMPP {
            get {
                return ResourceManager.GetString("RS_StromImMPP", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die StromImMPPBeiTeillast ähnelt.
        /// </summary>
        internal static string RS_StromImMPPBeiTeillast {
            get {
                return ResourceManager.GetString("RS_StromImMPPBeiTeillast", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Stromkoeffizient ähnelt.
        /// </summary>
        internal static string RS_Stromkoeffizient {
            get {
                return ResourceManager.GetString("RS_Stromkoeffizient", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Tarife ähnelt.
        /// </summary>
        internal static string RS_Tarife {
            get {
                return ResourceManager.GetString("RS_Tarife", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Tiefe ähnelt.
        /// </summary>
        internal static string RS_Tiefe {
            get {
                return ResourceManager.GetString("RS_Tiefe", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Trafolos ähnelt.
        /// </summary>
        internal static string RS_Trafolos {
            get {
                return ResourceManager.GetString("RS_Trafolos", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die TripleASi ähnelt.
        /// </summary>
        internal static string RS_TripleASi {
            get {
                return ResourceManager.GetString("RS_TripleASi", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Typ ähnelt.
        /// </summary>
        internal static string RS_Typ {
            get {
                return ResourceManager.GetString("RS_Typ", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Unternehmen ähnelt.
        /// </summary>
        internal static string RS_Unternehmen {
            get {
                return ResourceManager.GetString("RS_Unternehmen", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verschlossen  Gel ähnelt.
        /// </summary>
        internal static string RS_Verschlossen__Gel {
            get {
                // The double underscore is part of the key. The neighbouring RS_Verschlossen_AGM
                // uses a single one, so the two names are not built from one pattern.
                return ResourceManager.GetString("RS_Verschlossen__Gel", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Verschlossen  AGM ähnelt.
        /// </summary>
        internal static string RS_Verschlossen_AGM {
            get {
                return ResourceManager.GetString("RS_Verschlossen_AGM", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wechselrichter ähnelt.
        /// </summary>
        internal static string RS_Wechselrichter {
            get {
                return ResourceManager.GetString("RS_Wechselrichter", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Winkelkorrekturfaktor ähnelt.
        /// </summary>
        internal static string RS_Winkelkorrekturfaktor {
            get {
                return ResourceManager.GetString("RS_Winkelkorrekturfaktor", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Wirkungsgrad ähnelt.
        /// </summary>
        internal static string RS_Wirkungsgrad {
            get {
                return ResourceManager.GetString("RS_Wirkungsgrad", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zellspannung ähnelt.
        /// </summary>
        internal static string RS_Zellspannung {
            get {
                return ResourceManager.GetString("RS_Zellspannung", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zelltyp ähnelt.
        /// </summary>
        internal static string RS_Zelltyp {
            get {
                return ResourceManager.GetString("RS_Zelltyp", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Zusatzgeneratoren ähnelt.
        /// </summary>
        internal static string RS_Zusatzgeneratoren {
            get {
                return ResourceManager.GetString("RS_Zusatzgeneratoren", resourceCulture);
            }
        }
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die A ähnelt.
        /// </summary>
        internal static string RS_A {
            get {
                return ResourceManager.GetString("RS_A", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Own data set value ähnelt.
        /// </summary>
        internal static string RS_EigenerDatensatzWert {
            get {
                return ResourceManager.GetString("RS_EigenerDatensatzWert", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die J/(kg K) ähnelt.
        /// </summary>
        internal static string RS_JkgK {
            get {
                return ResourceManager.GetString("RS_JkgK", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die No entry ähnelt.
        /// </summary>
        internal static string RS_KeinEintrag {
            get {
                return ResourceManager.GetString("RS_KeinEintrag", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die %/°C ähnelt.
        /// </summary>
        internal static string RS_PercentPerC {
            get {
                return ResourceManager.GetString("RS_PercentPerC", resourceCulture);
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
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die s ähnelt.
        /// </summary>
        internal static string RS_S {
            get {
                return ResourceManager.GetString("RS_S", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die V ähnelt.
        /// </summary>
        internal static string RS_V {
            get {
                return ResourceManager.GetString("RS_V", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die W ähnelt.
        /// </summary>
        internal static string RS_W {
            get {
                return ResourceManager.GetString("RS_W", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die 0 ähnelt.
        /// </summary>
        internal static string RS_Zahl {
            get {
                return ResourceManager.GetString("RS_Zahl", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die pcs. ähnelt.
        /// </summary>
        internal static string RS_cnt {
            get {
                return ResourceManager.GetString("RS_cnt", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die kW ähnelt.
        /// </summary>
        internal static string RS_kW {
            get {
                return ResourceManager.GetString("RS_kW", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die kg ähnelt.
        /// </summary>
        internal static string RS_kg {
            get {
                return ResourceManager.GetString("RS_kg", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die mOhm ähnelt.
        /// </summary>
        internal static string RS_mOhm {
            get {
                return ResourceManager.GetString("RS_mOhm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die mm ähnelt.
        /// </summary>
        internal static string RS_mm {
            get {
                return ResourceManager.GetString("RS_mm", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die  ähnelt.
        /// </summary>
        internal static string RS_ohneWert {
            get {
                return ResourceManager.GetString("RS_ohneWert", resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die transformerless ähnelt.
        /// </summary>
        internal static string RS_trafoLosX {
            get {
                return ResourceManager.GetString("RS_trafoLosX", resourceCulture);
            }
        }
    }
#pragma warning restore 1591
}
