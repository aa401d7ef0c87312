namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        public static string RS_MeldungPVZuSILeistungZuGross {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(205942), resourceCulture);
          }
        }
        public static string RS_MeldungSimulationabgebrochen {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206008), resourceCulture);
          }
        }
        public static string RS_MeldungXphZusatzgenerator {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206074), resourceCulture);
          }
        }
        public static string RS_MeteodatenVon {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206134), resourceCulture);
          }
        }
        public static string RS_MicrosoftSQLServerCompactError {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206170), resourceCulture);
          }
        }
        public static string RS_MindEinEintragAnwaehlen {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206240), resourceCulture);
          }
        }
        public static string RS_MindestensEineDerVerschaltungenLiegtIm {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206296), resourceCulture);
          }
        }
        public static string RS_MindestensEinMPPTrackerMussMitPVModulenBelegtSein {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206382), resourceCulture);
          }
        }
        public static string RS_MindestlaufzeitDerAnlage {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206490), resourceCulture);
          }
        }
        public static string RS_MinimalerDimensionierungsfaktor {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206548), resourceCulture);
          }
        }
        public static string RS_MinMPPSpannung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206620), resourceCulture);
          }
        }
        public static string RS_MinSOC {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206658), resourceCulture);
          }
        }
        public static string RS_MinStart {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206680), resourceCulture);
          }
        }
        public static string RS_Mit {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206706), resourceCulture);
          }
        }
        public static string RS_MitVerbrauch {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206722), resourceCulture);
          }
        }
        public static string RS_Modul_anzeigen {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206756), resourceCulture);
          }
        }
        public static string RS_Modulanzahl {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206794), resourceCulture);
          }
        }
        public static string RS_ModulanzahlInReiheUeberschritten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206826), resourceCulture);
          }
        }
        public static string RS_ModulanzahlInReiheUnterschritten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206900), resourceCulture);
          }
        }
        public static string RS_ModulanzahlUeberschritten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(206974), resourceCulture);
          }
        }
        public static string RS_ModulanzahlUngleichVerschalteterModulanzahl {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207034), resourceCulture);
          }
        }
        public static string RS_ModulanzahlUnterschritten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207130), resourceCulture);
          }
        }
        public static string RS_ModulanzahlZuGross {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207190), resourceCulture);
          }
        }
        public static string RS_ModulanzahlZuKlein {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207236), resourceCulture);
          }
        }
        public static string RS_ModulanzahlZurueckgesetzt {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207282), resourceCulture);
          }
        }
        public static string RS_Modulbreite {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207342), resourceCulture);
          }
        }
        public static string RS_Moduldaten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207374), resourceCulture);
          }
        }
        public static string rs_Moduldegradation {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207404), resourceCulture);
          }
        }
        public static string RS_Module {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207446), resourceCulture);
          }
        }
        public static string RS_ModuleInReihe {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207468), resourceCulture);
          }
        }
        public static string RS_Modulflächenbild_3D_Planung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207504), resourceCulture);
          }
        }
        public static string RS_Modulflaeche {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207568), resourceCulture);
          }
        }
        public static string RS_Modulflaechen {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207602), resourceCulture);
          }
        }
        public static string RS_ModulflaechenNameZuLang {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207638), resourceCulture);
          }
        }
        public static string RS_Modulflaechenzuordnung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207694), resourceCulture);
          }
        }
        public static string RS_Modulhoehe {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207748), resourceCulture);
          }
        }
        public static string RS_Modultemperatur {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207778), resourceCulture);
          }
        }
        public static string RS_Monat {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207818), resourceCulture);
          }
        }
        public static string RS_Monate {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207838), resourceCulture);
          }
        }
        public static string RS_MPP {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207860), resourceCulture);
          }
        }
        public static string RS_MPPTracker {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207876), resourceCulture);
          }
        }
        public static string RS_NachInstallationderSolaranlage {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207906), resourceCulture);
          }
        }
        public static string RS_NaechsteSeite {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(207976), resourceCulture);
          }
        }
        public static string RS_Name {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208012), resourceCulture);
          }
        }
        public static string RS_Name_Energieversorger {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208030), resourceCulture);
          }
        }
        public static string RS_NECNurFuerUSA {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208082), resourceCulture);
          }
        }
        public static string RS_Neigung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208118), resourceCulture);
          }
        }
        public static string RS_NeigungDerModuleZuGross {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208142), resourceCulture);
          }
        }
        public static string RS_NeigungDerModuleZuKlein {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208198), resourceCulture);
          }
        }
        public static string RS_NeigungDerPVModule {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208254), resourceCulture);
          }
        }
        public static string RS_Nein {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208300), resourceCulture);
          }
        }
        public static string RS_Nennleistung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208318), resourceCulture);
          }
        }
        public static string RS_Nennspannung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208352), resourceCulture);
          }
        }
        public static string RS_NettoInvestition {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208386), resourceCulture);
          }
        }
        public static string RS_Netz {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208428), resourceCulture);
          }
        }
        public static string RS_Netzbezug {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208446), resourceCulture);
          }
        }
        public static string RS_Netzeinspeisung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208474), resourceCulture);
          }
        }
        public static string RS_Netzspannung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208514), resourceCulture);
          }
        }
        public static string RS_Netzwerkversion {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208548), resourceCulture);
          }
        }
        public static string RS_Neu {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208588), resourceCulture);
          }
        }
        public static string RS_NeuerKredit {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208604), resourceCulture);
          }
        }
        public static string RS_NeuerWechselrichter {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208636), resourceCulture);
          }
        }
        public static string RS_NeuesPVModul {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208684), resourceCulture);
          }
        }
        public static string RS_NeuesUnternehmen {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208718), resourceCulture);
          }
        }
        public static string RS_Nicht_mehr_als_drei_Batteriestränge {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208760), resourceCulture);
          }
        }
        public static string RS_NichtAktiviert {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208840), resourceCulture);
          }
        }
        public static string RS_NichtBelegt {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208878), resourceCulture);
          }
        }
        public static string RS_NichtGenugPlatz {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208910), resourceCulture);
          }
        }
        public static string RS_NichtLieferbareProdukte {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(208950), resourceCulture);
          }
        }
        public static string RS_NoMailApplicationFoundMessage {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209006), resourceCulture);
          }
        }
        public static string RS_NoNECTemperaturesForZIPCodeX {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209074), resourceCulture);
          }
        }
        public static string RS_NoPrinter {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209140), resourceCulture);
          }
        }
        public static string RS_nordAzimut {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209168), resourceCulture);
          }
        }
        public static string RS_Norden {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209198), resourceCulture);
          }
        }
        public static string RS_Nordosten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209220), resourceCulture);
          }
        }
        public static string RS_Nordwesten {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209248), resourceCulture);
          }
        }
        public static string RS_Norm {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209278), resourceCulture);
          }
        }
        public static string RS_Nov {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209296), resourceCulture);
          }
        }
        public static string RS_Nutzbare_Batterieenergie {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209312), resourceCulture);
          }
        }
        public static string RS_NutzbarePVEnergie {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209370), resourceCulture);
          }
        }
        public static string RS_NutzbarePVLeistung {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209414), resourceCulture);
          }
        }
        public static string RS_ObereGrenze {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209460), resourceCulture);
          }
        }
        public static string RS_OberePruefstelle {
          get {
            return ResourceManager.GetString(ObfuscatedStrings.StringTable.Get(209492), resourceCulture);
          }
        }
    }
}
