namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// Contains the list of HelpIDs
    /// </summary>
    public static class HelpIDs
    {
        /// <summary>
        /// Update - Dialog
        /// </summary>
        public static string InternetUpdate = "InternetUpdate";

        /// <summary>
        /// Panel Konfiguration auswählen
        /// </summary>
        public static string KonfigurationWaehlen = "PVFieldMeteoKonfiguration";

        /// <summary>
        /// Modulkennwerte
        /// </summary>
        public static string Modulkennwerte = "Modulkennwerte";

        /// <summary>
        /// Modulkennwerte - Basisdaten
        /// </summary>
        public static string ModulkennwerteBasisdaten = "ModulkennwerteBasisdaten";

        /// <summary>
        /// Modulkennwerte - Elektrische Kennwerte
        /// </summary>
        public static string ModulkennwerteElektrisch = "ModulkennwerteElektrisch";

        /// <summary>
        /// Modulkennwerte - Mechanische Kennwerte
        /// </summary>
        public static string ModulkennwerteMechanisch = "ModulkennwerteMechanisch";

        /// <summary>
        /// Modulkennwerte - UI STC Kennwerte
        /// </summary>
        public static string ModulkennwerteUISTC = "ModulkennwerteUISTC";

        /// <summary>
        /// Modulkennwerte - UI-Werte im Teillastbereich
        /// </summary>
        public static string ModulkennwerteUITeillast = "ModulkennwerteUITeillast";

        /// <summary>
        /// Modulkennwerte - Weitere Module
        /// </summary>
        public static string ModulkennwerteWeiteres = "ModulkennwerteWeiteres";

        /// <summary>
        /// Registrierung
        /// </summary>
        public static string Registrierung = "Registrierung";

        /// <summary>
        /// Modulflächen
        /// </summary>
        public static string PVFieldModulflaeche = "PVFieldModulflaeche";

        /// <summary>
        /// PV-Feld - Nahverschattung (intern)
        /// </summary>
        public static string PVFieldVerschattung = "PVFieldVerschattung";

        /// <summary>
        /// Metereologie
        /// </summary>
        public static string PVFieldModuldegradation = "PVFieldModuldegradation";

        /// <summary>
        /// Dialog Optionen
        /// </summary>
        public static string Optionen = "Optionen";

        /// <summary>
        /// Dialog zum Produkt abfrage
        /// </summary>
        public static string ProductDlg = "ProductDlg";

        /// <summary>
        /// DBEdit (Programmabfrage / Datenbankauswahl)
        /// </summary>
        public static string DBEdit = "DBEdit";

        /// <summary>
        /// Projektbericht
        /// </summary>
        public static string Projektbericht = "ProjectReport";

        /// <summary>
        /// Umrichter dimensionieren
        /// </summary>
        public static string VerschaltungBearbeiten = "Verschaltung_bearbeiten";

        /// <summary>
        /// Verschaltungsgrenzen (Variabler Wechselrichter)
        /// </summary>
        public static string Verschaltungsgrenzen = "Verschaltungsgrenzen";

        /// <summary>
        /// Werte der Verschaltung (variabler Wechselrichter)
        /// </summary>
        public static string WerteDerVerschaltung = "Werte_der_Verschaltung";

        /// <summary>
        /// WR-Kennwerte
        /// </summary>
        public static string WRkennwerte = "WR-Kennwerte";

        /// <summary>
        /// WR-Kennwerte - Basisdaten
        /// </summary>
        public static string WRkennwerteBasisdaten = "WR-Kennwerte_Basisdaten";

        /// <summary>
        /// WR-Kennwerte - Elektrische Kennwerte
        /// </summary>
        public static string WRkennwerteElektrisch = "WR-Kennwerte_Elektrisch";

        /// <summary>
        /// WR-Kennwerte - MPP
        /// </summary>
        public static string WRkennwerteMPP = "WR-Kennwerte_MPP";

        /// <summary>
        /// WR-Kennwerte - WR-Kennlinie
        /// </summary>
        public static string WRkennwerteKennlinie = "WR-Kennwerte_Leistung";

        /// <summary>
        /// Wechselrichter
        /// </summary>
        public static string Wechselrichter = "Wechselrichter";

        /// <summary>
        /// Feld Meteo - Verluste
        /// </summary>
        public static string VerlusteMeteo = "verluste_meteo";

        /// <summary>
        /// Feld PV-Verluste - PV Module
        /// </summary>
        public static string VerlustePVModule = "Verluste_PV_Mod";

        /// <summary>
        /// PV-Parameter - Weitere Parameter
        /// </summary>
        public static string PVFieldWeitereParameter = "PVFieldWeitereParameter2";

        /// <summary>
        /// Batterie-WR-Wirkungsgrad
        /// </summary>
        public static string BatterieWechselrichterWirkungsgrad = "BatterieWechselrichterWirkungsgrad";

        /// <summary>
        /// Kabelrandbedingungen
        /// </summary>
        public static string KabelRandbedingung = "KabelRandbedingung1";

        /// <summary>
        /// Formb AC-Netz
        /// </summary>
        public static string FormACNetz = "FormACNetz";

        /// <summary>
        /// Formb für Anlagenart und Simumationsparameter
        /// </summary>
        public static string FormAnlagenartSimulationsparameter = "FormAnlagenartSimulationsparameter";

        /// <summary>
        /// Einleitung
        /// </summary>
        public static string Einleitung = "Einleitung";

        /// <summary>
        /// WR Battrie
        /// </summary>
        public static string WRBatterieInv = "WRBattrieInv";

        /// <summary>
        /// Batterie Kennwerte
        /// </summary>
        public static string BatterieKennwerte = "BatterieKennwerte";

        /// <summary>
        /// Zusatzgenerator Kennwerte
        /// </summary>
        public static string ZusatzgenKennwerte = "ZusatzgenKennwerte";

        /// <summary>
        /// Batterie und WR
        /// </summary>
        public static string BatterieInvKonfigurationWaehlen = "BatterieInvKonfigurationWaehlen";

        /// <summary>
        ///  Batterie-Schonbetrieb
        /// </summary>
        public static string BatterieSchonbetrieb = "BatterieSchonbetrieb";

        /// <summary>
        /// Batterie Laderegelung
        /// </summary>
        public static string BatterieLaderegelung = "BatterieLaderegelung";

        /// <summary>
        /// WR-Wirkungsgrad
        /// </summary>
        public static string BatterieWRWirkungsgrad = "BatterieWRWirkungsgrad";

        /// <summary>
        /// Ladestrategie
        /// </summary>
        public static string BatterieLadestrategie = "BatterieLadestrategie";

        /// <summary>
        /// Schaltplan
        /// </summary>
        public static string Schaltplan = "Schaltplan";

        /// <summary>
        /// Solardeckungsrate
        /// </summary>
        public static string SolarDeckungsrate = "SolarDeckungsrate";

        /// <summary>
        /// Prio einstellen
        /// </summary>
        public static string PrioEinstellen = "PrioEinstellen";

        /// <summary>
        /// Einspeisetarif bearbeiten
        /// </summary>
        public static string EinspeiseTarifBearbeiten = "EinspeiseTarifBearbeiten";

        /// <summary>
        /// Bezugstarif bearbeiten
        /// </summary>
        public static string BezugsTarifBearbeiten = "BezugsTarifBearbeiten";

        /// <summary>
        /// Gewünschte Generatorleistung
        /// </summary>
        public static string GewuenschteGeneratorleistung = "GewuenschteGeneratorleistung";

        /// <summary>
        /// Verbrauch pro Jahr
        /// </summary>
        public static string Consumption = "Consumption";

        /// <summary>
        /// Datenbankauswahl
        /// </summary>
        public static string DbFastSelction = "DBFastSelection";
    }
}
