namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        
        public static string RS_VonWRzuGAK {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224634), resourceCulture);
            }
        }
        
        public static string RS_VonWRzuStrang {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224664), resourceCulture);
            }
        }
        
        public static string RS_VonWRzuTStecker {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224700), resourceCulture);
            }
        }
        
        public static string RS_VorgabeSchieflast {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224740), resourceCulture);
            }
        }
        
        public static string RS_VorgabeSystemspannung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224784), resourceCulture);
            }
        }
        
        public static string RS_vorhanden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224836), resourceCulture);
            }
        }
        
        public static string RS_VorherigeSeite {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224864), resourceCulture);
            }
        }
        
        public static string RS_VorInstallationDerAnlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224902), resourceCulture);
            }
        }
        
        public static string RS_Vorlagendatei_nicht_geladen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(224960), resourceCulture);
            }
        }
        
        public static string RS_VorschauDesDokuments {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225024), resourceCulture);
            }
        }
        
        public static string RS_VorschlagKleinerEinProzent {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225074), resourceCulture);
            }
        }
        
        public static string RS_WaehlenSieDasNeueVerzeichnisAus {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225136), resourceCulture);
            }
        }
        
        public static string RS_Warnung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225208), resourceCulture);
            }
        }
        
        public static string RS_Warnung_unverschaltete_Module {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225232), resourceCulture);
            }
        }
        
        public static string RS_WebbasierteWirtschaftlichkeitWeg {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225300), resourceCulture);
            }
        }
        
        public static string RS_WebinarLink {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225374), resourceCulture);
            }
        }
        
        public static string RS_Wechselr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225406), resourceCulture);
            }
        }
        
        public static string RS_Wechselrichter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225432), resourceCulture);
            }
        }
        
        public static string RS_Wechselrichter_anzeigen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225470), resourceCulture);
            }
        }
        
        public static string RS_Wechselrichter_auswählen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225526), resourceCulture);
            }
        }
        
        public static string RS_Wechselrichter_duplizieren {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225584), resourceCulture);
            }
        }
        
        public static string RS_Wechselrichter_loeschen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225646), resourceCulture);
            }
        }
        
        public static string RS_WechselrichterPlural {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225702), resourceCulture);
            }
        }
        
        public static string RS_Weiss {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225752), resourceCulture);
            }
        }
        
        public static string RS_Weissmatt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225772), resourceCulture);
            }
        }
        
        public static string RS_Weiter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225800), resourceCulture);
            }
        }
        
        public static string RS_Weitere_Verschaltungen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225822), resourceCulture);
            }
        }
        
        public static string RS_Weiteres {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225876), resourceCulture);
            }
        }
        
        public static string RS_WertDerSchieflast {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225902), resourceCulture);
            }
        }
        
        public static string RS_Werte {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225946), resourceCulture);
            }
        }
        
        public static string RS_Westen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225966), resourceCulture);
            }
        }
        
        public static string RS_WieFehlerKam {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(225988), resourceCulture);
            }
        }
        
        public static string RS_WilkommensText {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226022), resourceCulture);
            }
        }
        
        public static string RS_Willkommen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226060), resourceCulture);
            }
        }
        
        public static string RS_WirdWaehrendDerLaufzeitZugewiesen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226090), resourceCulture);
            }
        }
        
        public static string RS_Wirkungsgrad {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226166), resourceCulture);
            }
        }
        
        public static string RS_Wirkungsgrad_Batteriewechselrichter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226200), resourceCulture);
            }
        }
        
        public static string RS_WirkungsgradKennlinie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226280), resourceCulture);
            }
        }
        
        public static string RS_WirtschaftlicheKenngroessen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226332), resourceCulture);
            }
        }
        
        public static string RS_Wirtschaftlichkeit {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226396), resourceCulture);
            }
        }
        
        public static string RS_Wirtschaftlichkeitsanalyse {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226442), resourceCulture);
            }
        }
        
        public static string RS_WollenSie0Loeschen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226504), resourceCulture);
            }
        }
        
        public static string RS_WollenSieDenDatensatzLoeschen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226550), resourceCulture);
            }
        }
        
        public static string RS_WriteHasPermission {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226618), resourceCulture);
            }
        }
        
        public static string RS_Zaehler {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226664), resourceCulture);
            }
        }
        
        public static string RS_Zahlungen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226688), resourceCulture);
            }
        }
        
        public static string RS_Zahlungsuebersicht {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226716), resourceCulture);
            }
        }
        
        public static string RS_Zeile_hinzufuegen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226762), resourceCulture);
            }
        }
        
        public static string RS_ZeileLoeschen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226806), resourceCulture);
            }
        }
        
        public static string RS_Zeit {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226842), resourceCulture);
            }
        }
        
        public static string RS_ZeitInJahren {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226860), resourceCulture);
            }
        }
        
        public static string RS_Zeitversion {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226894), resourceCulture);
            }
        }
        
        public static string RS_Zurueck {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226926), resourceCulture);
            }
        }
        
        public static string RS_ZusammenschaltenMPPisMoeglich {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(226950), resourceCulture);
            }
        }
        
        public static string RS_ZusammenstellenDerUnterlagen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227018), resourceCulture);
            }
        }
        
        public static string RS_Zusatzgenerator {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227084), resourceCulture);
            }
        }
        
        public static string RS_Zusatzgeneratoren {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227124), resourceCulture);
            }
        }
        
        public static string RS_ZusatzgeneratorEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227168), resourceCulture);
            }
        }
        
        public static string RS_ZusatzgeneratorLeistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227222), resourceCulture);
            }
        }
        
        public static string RS_ZusatzgeneratorUeberlastung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227278), resourceCulture);
            }
        }
        
        public static string RS_Zweirichtungszähler {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227342), resourceCulture);
            }
        }
        
        public static string RS_Zyklenbelastung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227390), resourceCulture);
            }
        }
        
        public static string RS_Zyklus {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227430), resourceCulture);
            }
        }
        
        public static string RSEigenverbrauchsanteil {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227452), resourceCulture);
            }
        }
        
        public static string RSGesamtAnlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227502), resourceCulture);
            }
        }
        
        public static string RSkeineOderAlleMPPzusmmengeschaltet {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227534), resourceCulture);
            }
        }
        
        public static string RSl_Dachintegrierte_Anlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227608), resourceCulture);
            }
        }
        
        public static string RSl_ZusammenschaltenMPPnichtMoeglich {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227664), resourceCulture);
            }
        }
        
        public static string RSNochmalSpeichern {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227740), resourceCulture);
            }
        }
        
        public static string RSt_Anlagenart {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227780), resourceCulture);
            }
        }
        
        public static string RSt_Ausgabedatum {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227812), resourceCulture);
            }
        }
        
        public static string SollenIhreAenderungenGespeichertWerden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227848), resourceCulture);
            }
        }
        
        public static string Spaltenauswahl {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227928), resourceCulture);
            }
        }
        
        public static string ucCable_SetModus_In_3D_Visualisierung_errechneter_DC_Gesamtverlust {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(227960), resourceCulture);
            }
        }
        
        public static string ucCable_SetModus_In_3D_Visualisierung_errechneter_DC_Gesamtverlust_der_dachparallelen_Anlagenteile {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(228096), resourceCulture);
            }
        }
        
        public static string WollenSieDieAuswahlLoeschen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(StringObfuscation.StringTable.Get(228296), resourceCulture);
            }
        }
    }
}
