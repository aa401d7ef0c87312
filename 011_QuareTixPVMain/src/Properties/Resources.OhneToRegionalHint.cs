namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        
        public static string RS_Ohne {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209534), resourceCulture);
            }
        }
        
        public static string RS_OhneMcBox {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209552), resourceCulture);
            }
        }
        
        public static string RS_Ok {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209580), resourceCulture);
            }
        }
        
        public static string RS_Okt {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209594), resourceCulture);
            }
        }
        
        public static string RS_Onlineshop {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209610), resourceCulture);
            }
        }
        
        public static string RS_Optimum {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209640), resourceCulture);
            }
        }
        
        public static string RS_OrientierungZumDach {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209664), resourceCulture);
            }
        }
        
        public static string RS_OrtBzwStadtInAdresse {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209712), resourceCulture);
            }
        }
        
        public static string RS_Osten {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209762), resourceCulture);
            }
        }
        
        public static string RS_PaarTStecker {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209782), resourceCulture);
            }
        }
        
        public static string RS_PagePhotovol {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209816), resourceCulture);
            }
        }
        
        public static string RS_PfadZuLang {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209850), resourceCulture);
            }
        }
        
        public static string RS_Phase {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209880), resourceCulture);
            }
        }
        
        public static string RS_Phasig {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209900), resourceCulture);
            }
        }
        
        public static string RS_PhotoPlanLaenderCode {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209922), resourceCulture);
            }
        }
        
        public static string RS_PhotoPlanLoeschen {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(209972), resourceCulture);
            }
        }
        
        public static string RS_PhotoplanNichtMehrKonsistent {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210016), resourceCulture);
            }
        }
        
        public static string RS_PhotoplanPBAnzeigen {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210082), resourceCulture);
            }
        }
        
        public static string RS_PhotoplanVon {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210130), resourceCulture);
            }
        }
        
        public static string RS_PhotPlanNichtInstalliert {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210164), resourceCulture);
            }
        }
        
        public static string RS_Pläne {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210222), resourceCulture);
            }
        }
        
        public static string RS_PlanungVerwerfenZu3DWechseln {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210242), resourceCulture);
            }
        }
        
        public static string RS_PlzSuche {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210308), resourceCulture);
            }
        }
        
        public static string RS_PLZSucheVon {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210334), resourceCulture);
            }
        }
        
        public static string RS_Polig {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210366), resourceCulture);
            }
        }
        
        public static string RS_Position {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210386), resourceCulture);
            }
        }
        
        public static string RS_Postleitzahl {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210412), resourceCulture);
            }
        }
        
        public static string RS_PreisaenderungsfaktorArbeitspreis {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210446), resourceCulture);
            }
        }
        
        public static string RS_PreisaenderungsfaktorEigenverbrauchsabgabe {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210522), resourceCulture);
            }
        }
        
        public static string RS_PreisaenderungsfaktorEigenverbrauchsverguetung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210616), resourceCulture);
            }
        }
        
        public static string RS_PreisaenderungsfaktorEinspeisevergütung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210718), resourceCulture);
            }
        }
        
        public static string RS_PreisaenderungsfaktorGrundverguetung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210806), resourceCulture);
            }
        }
        
        public static string RS_PreisfuerDirektvermarktetenStrom {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210888), resourceCulture);
            }
        }
        
        public static string RS_PreisProKWh {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210962), resourceCulture);
            }
        }
        
        public static string RS_Presentation {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(210994), resourceCulture);
            }
        }
        
        public static string RS_pro_kWp {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211028), resourceCulture);
            }
        }
        
        public static string RS_ProductionForecast {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211052), resourceCulture);
            }
        }
        
        public static string RS_Produktbeschreibung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211098), resourceCulture);
            }
        }
        
        public static string RS_Produkttyp {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211146), resourceCulture);
            }
        }
        
        public static string RS_ProExpertDateien {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211176), resourceCulture);
            }
        }
        
        public static string RS_ProfileEntfernen {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211218), resourceCulture);
            }
        }
        
        public static string RS_ProgrammDatenbankUpdateNichtMoeglich {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211260), resourceCulture);
            }
        }
        
        public static string RS_Programmmodul {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211342), resourceCulture);
            }
        }
        
        public static string RS_ProgrammNichtLizenziert {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211378), resourceCulture);
            }
        }
        
        public static string RS_ProgramNameLong {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211434), resourceCulture);
            }
        }
        
        public static string RS_ProgramNameLongDorrevia {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211474), resourceCulture);
            }
        }
        
        public static string RS_ProgramNameLongDEBUG {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211528), resourceCulture);
            }
        }
        
        public static string RS_ProgramNameLongpremium {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211578), resourceCulture);
            }
        }
        
        public static string RS_ProgramNameLongDorraVel {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211632), resourceCulture);
            }
        }
        
        public static string RS_ProgramNameLongSMA {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211694), resourceCulture);
            }
        }
        
        public static string RS_Projekt {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211740), resourceCulture);
            }
        }
        
        public static string RS_Projektabbildung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211764), resourceCulture);
            }
        }
        
        public static string RS_Projektbeschreibung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211806), resourceCulture);
            }
        }
        
        public static string RS_Projektdaten {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211854), resourceCulture);
            }
        }
        
        public static string RS_Projektstandort {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211888), resourceCulture);
            }
        }
        
        public static string RS_Projektstatus {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211928), resourceCulture);
            }
        }
        
        public static string RS_Projekttitel {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211964), resourceCulture);
            }
        }
        
        public static string RS_ProzentualeAbregelung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(211998), resourceCulture);
            }
        }
        
        public static string RS_Pruefstellen {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212050), resourceCulture);
            }
        }
        
        public static string RS_PruefstellenBei {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212084), resourceCulture);
            }
        }
        
        public static string RS_Pruefung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212124), resourceCulture);
            }
        }
        
        public static string RS_Punkt_darf_nicht_gelöscht_werden {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212150), resourceCulture);
            }
        }
        
        public static string RS_PVAnlage {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212224), resourceCulture);
            }
        }
        
        public static string RS_PVGeneratorEnergie {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212250), resourceCulture);
            }
        }
        
        public static string RS_PVGeneratorleistung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212296), resourceCulture);
            }
        }
        
        public static string RS_PVModul {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212344), resourceCulture);
            }
        }
        
        public static string RS_PVModule {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212368), resourceCulture);
            }
        }
        
        public static string RS_PVModuleDemoInfo {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212394), resourceCulture);
            }
        }
        
        public static string RS_PVSOL_OnGrid_System {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212436), resourceCulture);
            }
        }
        
        public static string RS_PVSOL_OnGrid_System3D {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212484), resourceCulture);
            }
        }
        
        public static string RS_PVSOL_OnGrid_WithBatteries_System {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212536), resourceCulture);
            }
        }
        
        public static string RS_PVSOL_OnGrid_WithBatteries_System3d {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212612), resourceCulture);
            }
        }
        
        public static string RS_PVSOL_OnGrid_WithElecticityUsage_System {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212692), resourceCulture);
            }
        }
        
        public static string RS_PVSOL_OnGrid_WithElecticityUsage_System3D {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212780), resourceCulture);
            }
        }
        
        public static string RS_PvsolChm {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212872), resourceCulture);
            }
        }
        
        public static string RS_PVSOLDateiEndung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212898), resourceCulture);
            }
        }
        
        public static string RS_PVSOLProjektDateiEndung {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212940), resourceCulture);
            }
        }
        
        public static string RS_PVzuVerbrauch {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(212996), resourceCulture);
            }
        }
        
        public static string RS_Quelle_der_Werte {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(213032), resourceCulture);
            }
        }
        
        public static string RS_Rahmenfarbe {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(213074), resourceCulture);
            }
        }
        
        public static string RS_Ratenkredit {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(213106), resourceCulture);
            }
        }
        
        public static string RS_RegionalHintFor {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(213138), resourceCulture);
            }
        }
        
        public static string RS_RegionalHintGeneral {
            get {
                return ResourceManager.GetString(EncodedStrings.Get(213178), resourceCulture);
            }
        }
    }
}
