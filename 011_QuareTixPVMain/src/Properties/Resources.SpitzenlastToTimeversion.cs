namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        
        public static string RS_Spitzenlast {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217248), resourceCulture);
            }
        }
        
        public static string RS_SplitPhase {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217280), resourceCulture);
            }
        }
        
        public static string RS_SpracheAuswaehlen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217310), resourceCulture);
            }
        }
        
        public static string RS_Sromgestehungskosten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217354), resourceCulture);
            }
        }
        
        public static string RS_SSPVModule {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217404), resourceCulture);
            }
        }
        
        public static string RS_StadtStandort {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217434), resourceCulture);
            }
        }
        
        public static string RS_Stand_By_Verbrauch {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217470), resourceCulture);
            }
        }
        
        public static string RS_Standard {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217516), resourceCulture);
            }
        }
        
        public static string RS_StandardTeillastverhalten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217542), resourceCulture);
            }
        }
        
        public static string RS_Standardwerte_nicht_geladen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217602), resourceCulture);
            }
        }
        
        public static string RS_Standardwerte_werden_überschrieben {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217666), resourceCulture);
            }
        }
        
        public static string RS_StandortDerAnlage {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217744), resourceCulture);
            }
        }
        
        public static string RS_Steuer {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217788), resourceCulture);
            }
        }
        
        public static string RS_SteueraufEigenverbrauch {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217810), resourceCulture);
            }
        }
        
        public static string RS_Steuererstattung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217866), resourceCulture);
            }
        }
        
        public static string RS_Steuern {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217908), resourceCulture);
            }
        }
        
        public static string RS_Steuersatz1 {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217932), resourceCulture);
            }
        }
        
        public static string RS_Straenge {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217964), resourceCulture);
            }
        }
        
        public static string RS_StraengeWRUeberschritten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(217990), resourceCulture);
            }
        }
        
        public static string RS_Strang {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218048), resourceCulture);
            }
        }
        
        public static string RS_StranganzahlUeberschritten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218070), resourceCulture);
            }
        }
        
        public static string RS_Strangleitung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218132), resourceCulture);
            }
        }
        
        public static string RS_Strangleitungen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218168), resourceCulture);
            }
        }
        
        public static string RS_Strasse {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218208), resourceCulture);
            }
        }
        
        public static string RS_String {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218232), resourceCulture);
            }
        }
        
        public static string RS_Strings {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218254), resourceCulture);
            }
        }
        
        public static string RS_Strom {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218278), resourceCulture);
            }
        }
        
        public static string RS_Stromanbieter_Mitr_Postleitzahl {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218298), resourceCulture);
            }
        }
        
        public static string RS_StromBeiSTC {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218370), resourceCulture);
            }
        }
        
        public static string RS_Strombereich_des_Wechselrichters_A {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218402), resourceCulture);
            }
        }
        
        public static string RS_Strombezugspreis {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218480), resourceCulture);
            }
        }
        
        public static string RS_Stromkostenentwicklung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218522), resourceCulture);
            }
        }
        
        public static string RS_StromMPPTracker {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218576), resourceCulture);
            }
        }
        
        public static string RS_Stunde {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218616), resourceCulture);
            }
        }
        
        public static string RS_Stunden_des_Jahres_in_Batterieschonbetrieb {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218638), resourceCulture);
            }
        }
        
        public static string RS_Suddosten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218732), resourceCulture);
            }
        }
        
        public static string RS_suedAzimut {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218760), resourceCulture);
            }
        }
        
        public static string RS_Sueden {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218790), resourceCulture);
            }
        }
        
        public static string RS_Suedwesten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218812), resourceCulture);
            }
        }
        
        public static string RS_SummeInvestitionkosten {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218842), resourceCulture);
            }
        }
        
        public static string RS_SunnyIsland {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218896), resourceCulture);
            }
        }
        
        public static string RS_SupportInfoCompanyLabel {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218928), resourceCulture);
            }
        }
        
        public static string RS_SupportInfoCompanyWebsite {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(218984), resourceCulture);
            }
        }
        
        public static string RS_SupportInfoEmailAdress {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219044), resourceCulture);
            }
        }
        
        public static string RS_SupportInfoPhoneNumber {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219098), resourceCulture);
            }
        }
        
        public static string RS_SupportInfoServiceLabel {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219152), resourceCulture);
            }
        }
        
        public static string RS_System1 {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219208), resourceCulture);
            }
        }
        
        public static string RS_Systemkonfiguration {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219232), resourceCulture);
            }
        }
        
        public static string RS_Systemspannung {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219280), resourceCulture);
            }
        }
        
        public static string RS_SystemspannungModul {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219318), resourceCulture);
            }
        }
        
        public static string RS_SystemspannungWechselrichter {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219366), resourceCulture);
            }
        }
        
        public static string RS_Systemverluste {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219432), resourceCulture);
            }
        }
        
        public static string RS_Systemwirkungsgrad {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219470), resourceCulture);
            }
        }
        
        public static string RS_T_Stecker {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219516), resourceCulture);
            }
        }
        
        public static string RS_Tabelle_erfolgreich_in_die_Zwischenablage_kopiert_ {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219544), resourceCulture);
            }
        }
        
        public static string RS_Tabulator {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219654), resourceCulture);
            }
        }
        
        public static string RS_Tag {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219682), resourceCulture);
            }
        }
        
        public static string RS_Tage {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219698), resourceCulture);
            }
        }
        
        public static string RS_TagXvonY {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219716), resourceCulture);
            }
        }
        
        public static string RS_TarifAnzeigen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219742), resourceCulture);
            }
        }
        
        public static string RS_TarifAuswaehlen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219778), resourceCulture);
            }
        }
        
        public static string RS_TarifeNichtUebernommen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219818), resourceCulture);
            }
        }
        
        public static string RS_TarifgueltifgeitTooltip {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219872), resourceCulture);
            }
        }
        
        public static string RS_TarifgueltigkeitLabel {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219928), resourceCulture);
            }
        }
        
        public static string RS_TarifLoeschen {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(219980), resourceCulture);
            }
        }
        
        public static string RS_Tarifname {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220016), resourceCulture);
            }
        }
        
        public static string RS_Teillast_PVSOL {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220044), resourceCulture);
            }
        }
        
        public static string RS_Teillast_ZweiDioden {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220082), resourceCulture);
            }
        }
        
        public static string RS_Teillastkennwerte {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220130), resourceCulture);
            }
        }
        
        public static string RS_TeillastverhaltenCheck2D {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220174), resourceCulture);
            }
        }
        
        public static string RS_TeillastverhaltenCheckPVSOL {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220232), resourceCulture);
            }
        }
        
        public static string RS_Tel {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220296), resourceCulture);
            }
        }
        
        public static string RS_Telefax {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220312), resourceCulture);
            }
        }
        
        public static string RS_Telefon {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220336), resourceCulture);
            }
        }
        
        public static string rs_telefonNummer {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220360), resourceCulture);
            }
        }
        
        public static string RS_Temperatur {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220396), resourceCulture);
            }
        }
        
        public static string RS_Temperatur_pro_Modulfläche {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220426), resourceCulture);
            }
        }
        
        public static string RS_TextACNetz {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220488), resourceCulture);
            }
        }
        
        public static string RS_TextFileFilter {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220518), resourceCulture);
            }
        }
        
        public static string RS_TextInEinheit_AbstandInMeter {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220556), resourceCulture);
            }
        }
        
        public static string RS_TiefsterSonnenstand {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220622), resourceCulture);
            }
        }
        
        public static string RS_TimeRemainingForActivation {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220670), resourceCulture);
            }
        }
        
        public static string RS_TimeversionText {
            get {
                return ResourceManager.GetString(StringDecoder.Decode(220732), resourceCulture);
            }
        }
    }
}
