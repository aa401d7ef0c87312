namespace QuareTix.MeteoSynModul.Properties {
    using System;

    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    // Diese Klasse wurde von der StronglyTypedResourceBuilder automatisch generiert
    // -Klasse über ein Tool wie ResGen oder Visual Studio automatisch generiert.
    // Um einen Member hinzuzufügen oder zu entfernen, bearbeiten Sie die .ResX-Datei und führen Sie dann ResGen
    // mit der Option /str erneut aus, oder Sie erstellen Ihr VS-Projekt neu.
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        public static string TryImportManager_DisplayText_Try_Dateien;

        [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        internal Resources() {
        }

        /// <summary>
        ///   Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("QuareTix.MeteoSynModul.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        /// <summary>
        ///   Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        ///   Ressourcenzuordnungssuchvorgänge, welche diese stark typisierte Ressourcenklasse verwenden.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return resourceCulture;
            }
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            set {
                resourceCulture = value;
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to &quot;{0}&quot; ist schon in der Datenbank.
        /// </summary>
        internal static string _0__ist_schon_in_der_Datenbank {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("_0__ist_schon_in_der_Datenbank", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to {0}/{1} importiert.
        /// </summary>
        internal static string _0_1_2_importiert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("_0_1_2_importiert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to {0} / {1} importiert.
        /// </summary>
        internal static string _0_1_importiert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("_0_1_importiert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to {0} importiert.
        /// </summary>
        internal static string _0_importiert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("_0_importiert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Bundesland.
        /// </summary>
        internal static string Bundesland {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Bundesland", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Abbrechen.
        /// </summary>
        internal static string cancel {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("cancel", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Clear All.
        /// </summary>
        internal static string clearAll {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("clearAll", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to MeteoSyn - Klimadaten für neuen Standort erzeugen.
        /// </summary>
        internal static string CreateView_CreateView_MeteoSyn___Klimadaten_für_neuen_Standort_erzeugen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("CreateView_CreateView_MeteoSyn___Klimadaten_für_neuen_Standort_erzeugen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to GER.
        /// </summary>
        internal static string CurrentLanguageISO3Code {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("CurrentLanguageISO3Code", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Wert nicht gültig.
        /// </summary>
        internal static string DataImportPresenter_CheckInputValues_Wert_nicht_gültig {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("DataImportPresenter_CheckInputValues_Wert_nicht_gültig", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to °¡ in.
        /// </summary>
        internal static string DataImportView_SetStyles_G_in {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("DataImportView_SetStyles_G_in", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Monat.
        /// </summary>
        internal static string DataImportView_SetStyles_Monat {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("DataImportView_SetStyles_Monat", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to °C in.
        /// </summary>
        internal static string DataImportView_SetStyles_T_in {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("DataImportView_SetStyles_T_in", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Datenquelle.
        /// </summary>
        internal static string Datasource {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Datasource", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Datenimport ist gescheitert.
        /// </summary>
        internal static string Datenimport_ist_gescheitert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Datenimport_ist_gescheitert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Country (deu).
        /// </summary>
        internal static string DisplayLanguageForCountries {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("DisplayLanguageForCountries", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to DWD-Dateien (*.zip)|*.zip|Alle Dateien (*.*)|*.*.
        /// </summary>
        internal static string DWD_Dateien {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("DWD_Dateien", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Fehlende Informationen konnten nicht ermittelt werden.
        /// </summary>
        internal static string Fehlende_Informationen_konnten_nicht_ermittelt_werden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Fehlende_Informationen_konnten_nicht_ermittelt_werden", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File &quot;{0}&quot; ist schon im Zielordner.
        /// </summary>
        internal static string File__0__ist_schon_im_Zielordner {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("File__0__ist_schon_im_Zielordner", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to {0} Datei(en) eingelesen.
        /// </summary>
        internal static string File_eingelesen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("File_eingelesen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Path not Found.
        /// </summary>
        internal static string FileHelper_GetFilesRecursive_Path_not_Found {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("FileHelper_GetFilesRecursive_Path_not_Found", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Dateiname.
        /// </summary>
        internal static string Filename {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Filename", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Address is invalid.
        /// </summary>
        internal static string GmFormat {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("GmFormat", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Berechne Daten.
        /// </summary>
        internal static string InterpolationPresenter_CreateWbvInBackground_Calculating_Data {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("InterpolationPresenter_CreateWbvInBackground_Calculating_Data", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Rufe Webservice.
        /// </summary>
        internal static string InterpolationPresenter_CreateWbvInBackground_Calling_Webservice {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("InterpolationPresenter_CreateWbvInBackground_Calling_Webservice", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Erzeuge WBV-File.
        /// </summary>
        internal static string InterpolationPresenter_CreateWbvInBackground_Creating_WBV {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("InterpolationPresenter_CreateWbvInBackground_Creating_WBV", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Klimadaten konnten nicht erzeugt werden. .
        /// </summary>
        internal static string InterpolationPresenter_CreateWbvInBackground_Klimadaten_konnten_nicht_erzeugt_werden_ {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("InterpolationPresenter_CreateWbvInBackground_Klimadaten_konnten_nicht_erzeugt_werden_" +
                        "", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Verschiebe Klimadatenset.
        /// </summary>
        internal static string InterpolationPresenter_CreateWbvInBackground_Moving_WBV {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("InterpolationPresenter_CreateWbvInBackground_Moving_WBV", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Station.
        /// </summary>
        internal static string InterpolationPresenter_ShowDataInput_Station {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("InterpolationPresenter_ShowDataInput_Station", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Daily irradiation sum - kJ/(m²).
        /// </summary>
        internal static string IrradiationUnit_kJd_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("IrradiationUnit_kJd_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Hourly irradiation sum - kWh/(m²).
        /// </summary>
        internal static string IrradiationUnit_kWh_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("IrradiationUnit_kWh_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Monthly irradiation sum - MJ/(m²).
        /// </summary>
        internal static string IrradiationUnit_MJ_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("IrradiationUnit_MJ_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Ecliptic irradiance - W/(m²).
        /// </summary>
        internal static string IrradiationUnit_W_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("IrradiationUnit_W_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Monthly irradiation sum - Wh/(m²).
        /// </summary>
        internal static string IrradiationUnit_Wh_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("IrradiationUnit_Wh_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Yearly irradiation sum - Wh/(m²).
        /// </summary>
        internal static string IrradiationUnit_Whd_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("IrradiationUnit_Whd_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Konvertieren fehlgeschlagen Formatfehler: .
        /// </summary>
        internal static string Konvertieren_fehlgeschlagen_Formatfehler_ {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Konvertieren_fehlgeschlagen_Formatfehler_", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to kwhd/m2.
        /// </summary>
        internal static string kwhd_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("kwhd_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to kWh/m2.
        /// </summary>
        internal static string kwhm_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("kwhm_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Latitude (deg).
        /// </summary>
        internal static string Latitude {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Latitude", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Longitude (deg).
        /// </summary>
        internal static string Longitude {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Longitude", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Während des Imports ist ein Fehler aufgetreten.
        /// </summary>
        internal static string Messages_FehlerBeimImport_Während_des_Imports_ist_ein_Fehler_aufgetreten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FehlerBeimImport_Während_des_Imports_ist_ein_Fehler_aufgetreten", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Das ausgewählte File ist schon im MeteoSyn - Ordner..
        /// </summary>
        internal static string Messages_FileExistiertSchon_Das_ausgewählte_File_ist_schon_im_MeteoSyn___Ordner {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FileExistiertSchon_Das_ausgewählte_File_ist_schon_im_MeteoSyn___Ordner", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Das File &quot;{0}&quot; wird von einer anderen Anwendung verwendet..
        /// </summary>
        internal static string Messages_FileIstGesperrt_Das_File__0__wird_von_einer_anderen_Anwendung_verwendet {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FileIstGesperrt_Das_File__0__wird_von_einer_anderen_Anwendung_verwendet", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Das File ist importiert..
        /// </summary>
        internal static string Messages_FileIstImportiert_Das_File_ist_importiert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FileIstImportiert_Das_File_ist_importiert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Das ausgewählte File ist schon in der Datenbank..
        /// </summary>
        internal static string Messages_FileIstSchonInDerDatenbank_Das_ausgewählte_File_ist_schon_in_der_Datenbank {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FileIstSchonInDerDatenbank_Das_ausgewählte_File_ist_schon_in_der_Datenbank", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Das File &quot;{0}&quot; existiert nicht..
        /// </summary>
        internal static string Messages_FileNichtGefunden_Das_File__0__existiert_nicht {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FileNichtGefunden_Das_File__0__existiert_nicht", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Das ausgewählte File ist nicht im korrekten Format..
        /// </summary>
        internal static string Messages_FormatFehler_Das_ausgewählte_File_ist_nicht_im_korrekten_Format {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_FormatFehler_Das_ausgewählte_File_ist_nicht_im_korrekten_Format", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Es wurde kein File angegeben..
        /// </summary>
        internal static string Messages_KeinFileAngegeben_Es_wurde_kein_File_angegeben {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Messages_KeinFileAngegeben_Es_wurde_kein_File_angegeben", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Initialisiere Logik....
        /// </summary>
        internal static string MeteoIoC_Initialize_Initialisiere_Logik {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoIoC_Initialize_Initialisiere_Logik", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Initialisiere Views....
        /// </summary>
        internal static string MeteoIoC_Initialize_Initialisiere_Views {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoIoC_Initialize_Initialisiere_Views", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Initialisierung abgeschlossen.
        /// </summary>
        internal static string MeteoIoC_Initialize_Initialisierung_abgeschlossen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoIoC_Initialize_Initialisierung_abgeschlossen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Karte initialisiert.
        /// </summary>
        internal static string MeteoIoC_Initialize_Karte_initialisiert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoIoC_Initialize_Karte_initialisiert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Models initialisiert.
        /// </summary>
        internal static string MeteoIoC_Initialize_Models_initialisiert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoIoC_Initialize_Models_initialisiert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Verbinde mit Datenbank....
        /// </summary>
        internal static string MeteoIoC_Initialize_Verbinde_mit_Datenbank {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoIoC_Initialize_Verbinde_mit_Datenbank", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Meteonormaufruf ist gescheitert.
        /// </summary>
        internal static string Meteonormaufruf_gescheitert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Meteonormaufruf_gescheitert", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Meteonorm - Dateien (*.stc,*.dir,all.*)|*.stc;*.dir;All.*|Alle Dateien (*.*)|*.*.
        /// </summary>
        internal static string MeteonormImportManager_DisplayText_Meteonorm___Dateien {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteonormImportManager_DisplayText_Meteonorm___Dateien", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Datenbankerstellung beendet..
        /// </summary>
        internal static string MeteoSynModul_initializeApplication_Datenbankerstellung_beendet {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoSynModul_initializeApplication_Datenbankerstellung_beendet", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Erstelle Datenbank....
        /// </summary>
        internal static string MeteoSynModul_initializeApplication_Erstelle_Datenbank {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoSynModul_initializeApplication_Erstelle_Datenbank", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Es sind keine Klimadaten installiert. .
        /// </summary>
        internal static string MeteoSynModul_initializeApplication_Es_sind_keine_Klimadaten_installiert_ {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("MeteoSynModul_initializeApplication_Es_sind_keine_Klimadaten_installiert_", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to MJ/m².
        /// </summary>
        internal static string mj_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("mj_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Liegt am nächsten am errechneten Standort.
        /// </summary>
        internal static string nearestLocation {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("nearestLocation", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Neuer Standort.
        /// </summary>
        internal static string newLocation {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("newLocation", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Es wurde kein Staat ausgewählt.
        /// </summary>
        internal static string no_country_selected {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("no_country_selected", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Pfad auswählen.
        /// </summary>
        internal static string Ordner_auswählen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Ordner_auswählen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Nothing Found.
        /// </summary>
        internal static string RS_NothingFound {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_NothingFound", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Webservice not available.
        /// </summary>
        internal static string RS_WebserviceNotAvailable {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_WebserviceNotAvailable", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Zip not found.
        /// </summary>
        internal static string RS_ZipNotFound {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_ZipNotFound", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to SolarGis - Dateien (*.csv)|*.csv|Alle Dateien (*.*)|*.*.
        /// </summary>
        internal static string SolarGisHourlyImportManager_DisplayText_SolarGis___Dateien {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("SolarGisHourlyImportManager_DisplayText_SolarGis___Dateien", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Standort.
        /// </summary>
        internal static string Standort {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Standort", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Der Standort &quot;{0}&quot; ist schon in der Datenbank.
        /// </summary>
        internal static string Standort_0_ist_schon_in_der_Datenbank {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Standort_0_ist_schon_in_der_Datenbank", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to {0}.
        /// </summary>
        internal static string String1 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("String1", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Keine Eingabe.
        /// </summary>
        internal static string TemperatureConverter_AvailableUnits_Keine_Eingabe {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("TemperatureConverter_AvailableUnits_Keine_Eingabe", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Ambient temperature (average daily) - °C.
        /// </summary>
        internal static string TmFormat {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("TmFormat", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to W/m².
        /// </summary>
        internal static string w_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("w_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to WBV File konnte nicht erzeugt werden.
        /// </summary>
        internal static string Wbv_File_konnte_nicht_erzeugt_werden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Wbv_File_konnte_nicht_erzeugt_werden", resourceCulture);
            }
        }

        /// <summary>
        ///   Sucht eine lokalisierte Ressource vom Typ System.Boolean.
        /// </summary>
        internal static bool WbvImportManager_ConvertFile_False {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                object obj = ResourceManager.GetObject("WbvImportManager_ConvertFile_False", resourceCulture);
                return ((bool)(obj));
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to WBV - Dateien (*.wbv)|*.wbv|Alle Dateien (*.*)|*.*.
        /// </summary>
        internal static string WbvImportManager_DisplayText_WBV___Dateien {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvImportManager_DisplayText_WBV___Dateien", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File existiert nicht.
        /// </summary>
        internal static string WbvImportModel_ImportWbv_File_existiert_nicht {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvImportModel_ImportWbv_File_existiert_nicht", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Kein gültiger Pfad.
        /// </summary>
        internal static string WbvImportModel_ImportWbv_Kein_gültiger_Pfad {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvImportModel_ImportWbv_Kein_gültiger_Pfad", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Meteo installation is missing , please install.
        /// </summary>
        internal static string WbvImportPresenter_ImportWbv_Meteo_installation_is_missing__please_install {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvImportPresenter_ImportWbv_Meteo_installation_is_missing__please_install", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Version.
        /// </summary>
        internal static string WbvImportPresenter_WbvImportPresenter_Version {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvImportPresenter_WbvImportPresenter_Version", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Import fehlgeschlagen.
        /// </summary>
        internal static string WbvLocationModel_ImportWbv_import_failed {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvLocationModel_ImportWbv_import_failed", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to [Import fehlgeschlagen] - [File existiert schon].
        /// </summary>
        internal static string WbvLocationModel_ImportWbv_Import_failed___File_allready_exists {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvLocationModel_ImportWbv_Import_failed___File_allready_exists", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Import erfolgreich.
        /// </summary>
        internal static string WbvLocationModel_ImportWbv_import_successful {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("WbvLocationModel_ImportWbv_import_successful", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Wh/m2.
        /// </summary>
        internal static string whd_m2 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("whd_m2", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string for the web address.
        /// </summary>
        internal static string www_gardazo_de {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("www_gardazo_de", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Bis.
        /// </summary>
        internal static string Zeitraum_Bis {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Zeitraum_Bis", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Von.
        /// </summary>
        internal static string Zeitraum_Von {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("Zeitraum_Von", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Zip Code.
        /// </summary>
        internal static string zipcode {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("zipcode", resourceCulture);
            }
        }
    }
}
