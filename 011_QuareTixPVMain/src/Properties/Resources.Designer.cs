namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        
        public static string RS_BitteWartenSieDatenbankWirdAktualisiert {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_BitteWartenSieDatenbankWirdAktualisiert", resourceCulture);
            }
        }
        
        public static string RS_Blatt {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Blatt", resourceCulture);
            }
        }
        
        public static string RS_Breite {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Breite", resourceCulture);
            }
        }
        
        public static string RS_Brennstoff {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Brennstoff", resourceCulture);
            }
        }
        
        public static string RS_Brennstoffkosten {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Brennstoffkosten", resourceCulture);
            }
        }
        
        public static string RS_Brennstoffverbrauch {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Brennstoffverbrauch", resourceCulture);
            }
        }
        
        public static string RS_Bundesland {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Bundesland", resourceCulture);
            }
        }
        
        public static string RS_BundeslandStandort {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_BundeslandStandort", resourceCulture);
            }
        }
        
        public static string RS_CashFlowTabelle {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_CashFlowTabelle", resourceCulture);
            }
        }
        
        public static string RS_Cluster {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Cluster", resourceCulture);
            }
        }
        
        public static string RS_Clusters {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Clusters", resourceCulture);
            }
        }
        
        public static string RS_Computer {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Computer", resourceCulture);
            }
        }
        
        public static string RS_Copyright {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Copyright", resourceCulture);
            }
        }
        
        public static string RS_CosEinspeisung {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_CosEinspeisung", resourceCulture);
            }
        }
        
        public static string RS_CosNetzbildend {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_CosNetzbildend", resourceCulture);
            }
        }
        
        public static string RS_CosVorgabe {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_CosVorgabe", resourceCulture);
            }
        }
        
        public static string RS_Countries {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Countries", resourceCulture);
            }
        }
        
        public static string RS_CountrycodesDeu {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_CountrycodesDeu", resourceCulture);
            }
        }
        
        public static string RS_CSVoderAlleDateien {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_CSVoderAlleDateien", resourceCulture);
            }
        }
        
        public static string RS_Dachansicht {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dachansicht", resourceCulture);
            }
        }
        
        public static string RS_DachintegriertHinterlueftet {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DachintegriertHinterlueftet", resourceCulture);
            }
        }
        
        public static string RS_DachintegriertNichtHinterlueftet {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DachintegriertNichtHinterlueftet", resourceCulture);
            }
        }
        
        public static string RS_Dachparallel {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dachparallel", resourceCulture);
            }
        }
        
        public static string RS_Dachplan {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dachplan", resourceCulture);
            }
        }
        
        public static string RS_Danfoss_System {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Danfoss_System", resourceCulture);
            }
        }
        
        public static string RS_DasPVModulIstNurFuerWechselrichterMitTrafoGeeignetSieHabenEinenTrafolosenWechselrichterAusgewaehlt {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DasPVModulIstNurFuerWechselrichterMitTrafoGeeignetSieHabenEinenTrafol" +
                        "osenWechselrichterAusgewaehlt", resourceCulture);
            }
        }
        
        public static string RS_Datei {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Datei", resourceCulture);
            }
        }
        
        public static string RS_Datei_nicht_gefunden {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Datei_nicht_gefunden", resourceCulture);
            }
        }
        
        public static string RS_DateiGeoeffnet {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DateiGeoeffnet", resourceCulture);
            }
        }
        
        public static string RS_DateiKorrupt {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DateiKorrupt", resourceCulture);
            }
        }
        
        public static string RS_DateiNichtVorhanden {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DateiNichtVorhanden", resourceCulture);
            }
        }
        
        public static string RS_Datenbank {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Datenbank", resourceCulture);
            }
        }
        
        public static string RS_DatenbankenSdfSdfAccessDatenbankenMdbMdb {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenbankenSdfSdfAccessDatenbankenMdbMdb", resourceCulture);
            }
        }
        
        public static string RS_DatenbankErfolgreichImportiert {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenbankErfolgreichImportiert", resourceCulture);
            }
        }
        
        public static string RS_DatenbankImport {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenbankImport", resourceCulture);
            }
        }
        
        public static string RS_DatenbankKorrupt {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenbankKorrupt", resourceCulture);
            }
        }
        
        public static string RS_DatenbankSpeichernVorZurücksetzen {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenbankSpeichernVorZurücksetzen", resourceCulture);
            }
        }
        
        public static string RS_DatenblattBatterie {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenblattBatterie", resourceCulture);
            }
        }
        
        public static string RS_DatenblattBatterieWR {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenblattBatterieWR", resourceCulture);
            }
        }
        
        public static string RS_DatenblätterAnzeigen {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenblätterAnzeigen", resourceCulture);
            }
        }
        
        public static string RS_DatenblattPVModulAnzeigen {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenblattPVModulAnzeigen", resourceCulture);
            }
        }
        
        public static string RS_DatenblattWechselrichterAnzeigen {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenblattWechselrichterAnzeigen", resourceCulture);
            }
        }
        
        public static string RS_DatenblattZusatzgen {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenblattZusatzgen", resourceCulture);
            }
        }
        
        public static string RS_DatenErfolgreichImportiert {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatenErfolgreichImportiert", resourceCulture);
            }
        }
        
        public static string RS_DatensatzMitGleicherBezeichnung {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatensatzMitGleicherBezeichnung", resourceCulture);
            }
        }
        
        public static string RS_Datum {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Datum", resourceCulture);
            }
        }
        
        public static string RS_DatumInbetriebnahme {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DatumInbetriebnahme", resourceCulture);
            }
        }
        
        public static string RS_Dauer {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dauer", resourceCulture);
            }
        }
        
        public static string RS_DauerDerEinspeiseverguetung {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DauerDerEinspeiseverguetung", resourceCulture);
            }
        }
        
        public static string RS_Dauerleistung {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dauerleistung", resourceCulture);
            }
        }
        
        public static string RS_DC_Trennschalter {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DC_Trennschalter", resourceCulture);
            }
        }
        
        public static string RS_DCHauptleitung {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DCHauptleitung", resourceCulture);
            }
        }
        
        public static string RS_DCTrennerImGAK {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DCTrennerImGAK", resourceCulture);
            }
        }
        
        public static string RS_DCTrennerImWR {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DCTrennerImWR", resourceCulture);
            }
        }
        
        public static string RS_DCTrennerSeparat {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DCTrennerSeparat", resourceCulture);
            }
        }
        
        public static string RS_DefaultEinspeisetarif {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DefaultEinspeisetarif", resourceCulture);
            }
        }
        
        public static string RS_DegradierteNetzeinspeisungImErstenJahr {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DegradierteNetzeinspeisungImErstenJahr", resourceCulture);
            }
        }
        
        public static string RS_DemoClimate {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DemoClimate", resourceCulture);
            }
        }
        
        public static string RS_DerEingegebeneZipCodeIstFalsch {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DerEingegebeneZipCodeIstFalsch", resourceCulture);
            }
        }
        
        public static string RS_DerErtrag {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DerErtrag", resourceCulture);
            }
        }
        
        public static string RS_DerMPPTrackerIstNichtBelegt {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DerMPPTrackerIstNichtBelegt", resourceCulture);
            }
        }
        
        public static string RS_Dez {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dez", resourceCulture);
            }
        }
        
        public static string RS_Dialog_PDF {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dialog_PDF", resourceCulture);
            }
        }
        
        public static string RS_DialogDxfFile {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DialogDxfFile", resourceCulture);
            }
        }
        
        public static string RS_DieAnwendungWirdJetztBeendet {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieAnwendungWirdJetztBeendet", resourceCulture);
            }
        }
        
        public static string RS_DieDateiExistiertBereits {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieDateiExistiertBereits", resourceCulture);
            }
        }
        
        public static string RS_DieDateiKannNichtInDieserProgammversionGeladenWerden {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieDateiKannNichtInDieserProgammversionGeladenWerden", resourceCulture);
            }
        }
        
        public static string RS_DieEingegebeneAutonomiezeitIstZuHoch {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieEingegebeneAutonomiezeitIstZuHoch", resourceCulture);
            }
        }
        
        public static string RS_DieErgebnisseSindDurchEineMathematischeModellrechnungDerFirma {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieErgebnisseSindDurchEineMathematischeModellrechnungDerFirma", resourceCulture);
            }
        }
        
        public static string RS_DieFolgendenSystemdateienFehlen {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieFolgendenSystemdateienFehlen", resourceCulture);
            }
        }
        
        public static string RS_DieInstallierteVersionVonPVSOLUndDieDatenbankSindAufDemAktuellenStand {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieInstallierteVersionVonPVSOLUndDieDatenbankSindAufDemAktuellenStand" +
                        "", resourceCulture);
            }
        }
        
        public static string RS_DieLeistung {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieLeistung", resourceCulture);
            }
        }
        
        public static string RS_DiePhasendifferenzZwischenDenWechselrichternSchieflastUeberschreitetDasMaximum {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DiePhasendifferenzZwischenDenWechselrichternSchieflastUeberschreitetDa" +
                        "sMaximum", resourceCulture);
            }
        }
        
        public static string RS_DiePraesentationKannNichtErzeugtWerden {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DiePraesentationKannNichtErzeugtWerden", resourceCulture);
            }
        }
        
        public static string RS_DiePVModuleKoennenNichtImportiertWerden {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DiePVModuleKoennenNichtImportiertWerden", resourceCulture);
            }
        }
        
        public static string rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar", resourceCulture);
            }
        }
        
        public static string RS_DieVerschaltungenLiegenIm {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieVerschaltungenLiegenIm", resourceCulture);
            }
        }
        
        public static string RS_DieVerschaltungLiegtIm {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieVerschaltungLiegtIm", resourceCulture);
            }
        }
        
        public static string RS_DieWechselrichterKoennenNichtImportiertWerden {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_DieWechselrichterKoennenNichtImportiertWerden", resourceCulture);
            }
        }
        
        public static string RS_Dimensionierungsfaktor {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dimensionierungsfaktor", resourceCulture);
            }
        }
        
        public static string RS_Dimensionierungsfaktor_des_Wechselrichters_prozent {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString("RS_Dimensionierungsfaktor_des_Wechselrichters_prozent", resourceCulture);
            }
        }
    }
}
