namespace QuareTix.PV.Main.Properties {
    
    
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die .ResX-Datei und führen Sie dann ResGen
    // mit der /str-Option erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    public partial class Resources {
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Energie aus den Batterie-Wechselrichtern ähnelt.
        /// </summary>
        public static string RS_EnergieAusDenBatteriewechselrichtern {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(189738), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Energiebilanz ähnelt.
        /// </summary>
        public static string RS_EnergieBilanz {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(189820), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ent-,Ladeleistung max ähnelt.
        /// </summary>
        public static string RS_EntLadeleistungMax {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(189856), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Entladewirkungsgrad ähnelt.
        /// </summary>
        public static string RS_Entladewirkungsgrad {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(189902), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Projekt erfolgreich erstellt ähnelt.
        /// </summary>
        public static string RS_ErfolgreichErstellt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(189950), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ergebnisse nach Steuern ähnelt.
        /// </summary>
        public static string RS_ErgebnisNachSteuern {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(189998), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ergebnisse ähnelt.
        /// </summary>
        public static string RS_Ergebnisse {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190046), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ergebnisse, wurden nicht gefunden, bitte führen Sie zuvor die Ergebnissimulation aus ähnelt.
        /// </summary>
        public static string RS_ErgebnisseNichtVorhanden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190076), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ergebnisse werden geladen ähnelt.
        /// </summary>
        public static string RS_ErgebnisseWerdenGeladen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190134), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die &quot;Ergebnisse vor Steuern&quot; ähnelt.
        /// </summary>
        public static string RS_ErgebnisVorSteuern {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190190), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erlöse ähnelt.
        /// </summary>
        public static string RS_Erloese {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190236), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ermitteln Sie die passenden Batterien durch Klicken auf &lt;&lt;&quot;Passende Batterien&quot;&gt;&gt; ähnelt.
        /// </summary>
        public static string RS_ErmittelnSieDiePassendenBatterienDurchKlickenAufLtLt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190260), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ermitteln Sie die passenden Batterie-Wechselrichter-Konfigurationen durch Klicken auf &lt;&lt;&quot;Passende Batterie-Wechselrichter- Konfigurationen&quot;&gt;&gt; ähnelt.
        /// </summary>
        public static string RS_ErmittelnSieDiePassendenBatterieWechselrichterDurch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190374), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ersparnisse im ersten Jahr ähnelt.
        /// </summary>
        public static string RS_ErsparnisseEmErstenJahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190486), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erstellt duch ähnelt.
        /// </summary>
        public static string RS_Erstellt_duch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190542), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die erste Seite ähnelt.
        /// </summary>
        public static string RS_ErsteSeite {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190578), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ertragsminderung durch Abschattung ähnelt.
        /// </summary>
        public static string RS_ErtragsminderungDurchAbschattung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190608), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ertragsprognose Alle WR ähnelt.
        /// </summary>
        public static string RS_ErtragsprognoseAlleWR {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190682), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erzeugungsvergütung ähnelt.
        /// </summary>
        public static string RS_Erzeugungsverguetung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190734), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erzeugungsvergütung im ersten Jahr ähnelt.
        /// </summary>
        public static string RS_ErzeugungsverguetungImErstenJahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190784), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es gelten die Garantiebestimmungen der jeweiligen Hersteller ähnelt.
        /// </summary>
        public static string RS_EsGeltenDieGarantiebestimmungenDerJeweiligenHersteller {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190858), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es ist eine Datenbank mit einer aktuelleren Version vorhanden. Diese muss in die Programmdaten kopiert werden. ähnelt.
        /// </summary>
        public static string RS_EsIstEineDatenbankMitEinerAktuellerenVersionVorhanden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(190976), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es ist ein neues kostenfreies Release der Datenbank verfügbar. Das Update ist über den Premiumdatenbankmanager zu installieren. ähnelt.
        /// </summary>
        public static string RS_EsIstEinNeuesKostenfreiesRelease {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191092), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es wurden keine passenden Wechselrichterkonfigurationen ermittelt. Ändern Sie die Eingabeparameter oder geben eine passende Anlagenbezeichnung ein und versuchen Sie es anschließend erneut! ähnelt.
        /// </summary>
        public static string RS_EsWurdenKeinePassendenWechselrichterkonfigurationenErmittelt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191166), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Es wurde noch keine Batterie ausgewählt ähnelt.
        /// </summary>
        public static string RS_EsWurdeNochKeineBatterieAusgewaehlt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191296), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die eta DC/DC nenn ähnelt.
        /// </summary>
        public static string RS_EtaDcDcNenn {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191376), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Existierender Kredit ähnelt.
        /// </summary>
        public static string RS_ExistierenderKredit {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191408), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Export ähnelt.
        /// </summary>
        public static string RS_Export {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191456), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Faktor ähnelt.
        /// </summary>
        public static string RS_Faktor {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191478), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Favoriten ähnelt.
        /// </summary>
        public static string RS_Favoriten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191500), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fax ähnelt.
        /// </summary>
        public static string RS_Fax {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191528), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die FaxNummer ähnelt.
        /// </summary>
        public static string RS_FaxNummer {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191544), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Feb ähnelt.
        /// </summary>
        public static string RS_Feb {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191572), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehler ähnelt.
        /// </summary>
        public static string RS_Fehler {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191588), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehler beim Import der Daten ähnelt.
        /// </summary>
        public static string RS_Fehler_beim_Import_der_Daten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191610), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beim Ändern der Datenbank ist ein Fehler aufgetreten. ähnelt.
        /// </summary>
        public static string RS_FehlerBeimAktivieren {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191676), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beim Exportieren wurde folgender Fehler festgestellt: {0} ähnelt.
        /// </summary>
        public static string RS_FehlerBeimEreugenDerDatei {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191726), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beim Kopieren der Datenbank ist ein Fehler aufgetreten. 
        ///Der Datenbankmanager befindet sich im Entwicklermodus und wird beendet. ähnelt.
        /// </summary>
        public static string RS_FehlerBeimKopierenDerDatei {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191786), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beim Laden der Farben ist ein Fehler aufgetreten. Die Farben werden auf Standardeinstellungen zurückgesetzt ähnelt.
        /// </summary>
        public static string RS_FehlerBeimLadenDerFarben {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191848), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Beim Laden ist ein Versionsfehler aufgetreten. Bitte rufen Sie beim Projekt die Funktion &quot;In aktuelle Datenversion kopieren&quot; auf ähnelt.
        /// </summary>
        public static string RS_FehlerBeimLadenFalscheDateiversion {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191906), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehler: keine 3D-Anlage ähnelt.
        /// </summary>
        public static string rs_FehlerKeine3DAnlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(191984), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehler: Unternehmen leer ähnelt.
        /// </summary>
        public static string RS_FehlerLeeresUnternehmen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192032), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehlermeldung ähnelt.
        /// </summary>
        public static string RS_Fehlermeldung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192088), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fehlermeldung finden ähnelt.
        /// </summary>
        public static string RS_FehlermeldungFinden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192124), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die FI EN 50178 ähnelt.
        /// </summary>
        public static string RS_FI_Schalter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192172), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Finanzierung ähnelt.
        /// </summary>
        public static string RS_Finanzierung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192204), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Firma ähnelt.
        /// </summary>
        public static string RS_Firma {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192238), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Erstes ähnelt.
        /// </summary>
        public static string RS_First {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192258), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die FI prüfen ähnelt.
        /// </summary>
        public static string RS_FIÜberprüfen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192278), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fördergebietsstufe ähnelt.
        /// </summary>
        public static string RS_Foerderungen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192312), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Objektvorschau ähnelt.
        /// </summary>
        public static string RS_Foto_Vorschau {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192346), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Frei ähnelt.
        /// </summary>
        public static string RS_Frei {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192382), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Freischaltung ähnelt.
        /// </summary>
        public static string RS_Freischaltung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192400), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Fuer alle Anlagen ähnelt.
        /// </summary>
        public static string RS_FueralleAnlagen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192436), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die für MPP-Tracker ähnelt.
        /// </summary>
        public static string RS_FuerMPPTracker {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192476), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die GAK ähnelt.
        /// </summary>
        public static string RS_GAK {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192514), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Ganze Seite ähnelt.
        /// </summary>
        public static string RS_GanzeSeite {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192530), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die geändert ähnelt.
        /// </summary>
        public static string RS_Geaendert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192560), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gebaeudeanlage ähnelt.
        /// </summary>
        public static string RS_Gebaeudeanlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192588), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Geben Sie die Bearbeiterin ein ähnelt.
        /// </summary>
        public static string RS_Geben_Sie_die_Bearbeiterin_ein {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192626), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Geben Sie eine Projektnummer ein ähnelt.
        /// </summary>
        public static string RS_Geben_Sie_eine_Projektnummer_ein {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192696), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Geben Sie einen Projekttitel ein ähnelt.
        /// </summary>
        public static string RS_Geben_Sie_einen_Projekttitel_ein {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192770), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Geneheimigt von ähnelt.
        /// </summary>
        public static string RS_Genehmigt_von {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192844), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generatorfläche geneigt ähnelt.
        /// </summary>
        public static string RS_GeneigteFläche {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192880), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generator ähnelt.
        /// </summary>
        public static string RS_Generator {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192918), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generatoranschlusskasten ähnelt.
        /// </summary>
        public static string RS_Generatoranschlusskasten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(192946), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generatorfläche  ähnelt.
        /// </summary>
        public static string RS_Generatorflaeche {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193004), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generatorleistung ähnelt.
        /// </summary>
        public static string RS_Generatorleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193046), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Generatorstrom ähnelt.
        /// </summary>
        public static string RS_Generatorstrom {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193090), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtabgabe ähnelt.
        /// </summary>
        public static string RS_Gesamtabgabe {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193128), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Batteriegesamtenergie ähnelt.
        /// </summary>
        public static string RS_Gesamtbatterieenergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193162), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamte Investitionskosten ähnelt.
        /// </summary>
        public static string RS_GesamteInvestitionskosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193214), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die GKR [1/10 %] ähnelt.
        /// </summary>
        public static string RS_Gesamtkapitalrendite {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193274), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtleistung ähnelt.
        /// </summary>
        public static string RS_Gesamtleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193324), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtverbrauch ähnelt.
        /// </summary>
        public static string RS_Gesamtverbrauch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193362), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtvergütung ähnelt.
        /// </summary>
        public static string RS_Gesamtverguetung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193402), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtvergütung im ersten Jahr ähnelt.
        /// </summary>
        public static string RS_GesamtverguetungImErstenJahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193444), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtverlust ähnelt.
        /// </summary>
        public static string RS_Gesamtverlust {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193510), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gesamtverlust eingeben ähnelt.
        /// </summary>
        public static string RS_GesamtverlustEingeben {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193546), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gewicht ähnelt.
        /// </summary>
        public static string RS_Gewicht {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193598), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gewinne durch ähnelt.
        /// </summary>
        public static string RS_Gewinne_durch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193622), resourceCulture);
            }
        }
        
        /// <summary>
        ///   Sucht eine lokalisierte Zeichenfolge, die Gewünschte Generatorleistung ähnelt.
        /// </summary>
        public static string RS_GewuenschteGeneratorleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringEncryption.StringDecryptor.Decrypt(193658), resourceCulture);
            }
        }
    }
}
