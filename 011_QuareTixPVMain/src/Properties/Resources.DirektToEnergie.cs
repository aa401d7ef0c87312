namespace QuareTix.PV.Main.Properties {
    using StringProtection;
    
    
    public partial class Resources {
        
        public static string RS_Direkt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185668), resourceCulture);
            }
        }
        
        public static string RS_Direkter_Eigenverbrauch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185690), resourceCulture);
            }
        }
        
        public static string RS_DOCXSchließen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185746), resourceCulture);
            }
        }
        
        public static string RS_Dokumentenart {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185782), resourceCulture);
            }
        }
        
        public static string RS_Drucken {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185818), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo0_GlobalstrahlungHorizontal {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185842), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo1_AbweichungVomStandardspektrum {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(185922), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo2_Aufständerung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186010), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo3_Verschattung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186066), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo3A_AbschattungDiffus {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186120), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo4_Reflexion {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186186), resourceCulture);
            }
        }
        
        public static string RS_EB_Meteo5_GlobalstrahlungAufModul {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186234), resourceCulture);
            }
        }
        
        public static string RS_EB_PV0_PVGlobalstrahlung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186310), resourceCulture);
            }
        }
        
        public static string RS_EB_PV1_Verschmutzung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186368), resourceCulture);
            }
        }
        
        public static string RS_EB_PV10_VerkabelungDC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186418), resourceCulture);
            }
        }
        
        public static string RS_EB_PV11_MöglichePVEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186470), resourceCulture);
            }
        }
        
        public static string RS_EB_PV12_AbregelungU {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186530), resourceCulture);
            }
        }
        
        public static string RS_EB_PV13_AbregelungI {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186578), resourceCulture);
            }
        }
        
        public static string RS_EB_PV14_AbregelungPDC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186626), resourceCulture);
            }
        }
        
        public static string RS_EB_PV15_AbregelungPAC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186678), resourceCulture);
            }
        }
        
        public static string RS_EB_PV16_MPPAnpassung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186730), resourceCulture);
            }
        }
        
        public static string RS_EB_PV17_ErzeugtePVEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186780), resourceCulture);
            }
        }
        
        public static string RS_EB_PV2_STCKonversion {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186840), resourceCulture);
            }
        }
        
        public static string RS_EB_PV3_PVNennenergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186890), resourceCulture);
            }
        }
        
        public static string RS_EB_PV4_3D_Modulabschattung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(186940), resourceCulture);
            }
        }
        
        public static string RS_EB_PV4_Teillast {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187002), resourceCulture);
            }
        }
        
        public static string RS_EB_PV5_Temperatur {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187042), resourceCulture);
            }
        }
        
        public static string RS_EB_PV6_DiodenVerluste {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187086), resourceCulture);
            }
        }
        
        public static string RS_EB_PV7_MismatchUser {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187138), resourceCulture);
            }
        }
        
        public static string RS_EB_PV8_MismatchVerschaltung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187186), resourceCulture);
            }
        }
        
        public static string RS_EB_PV9_Stringverkabelung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187250), resourceCulture);
            }
        }
        
        public static string RS_EB_WR0_EingangsEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187308), resourceCulture);
            }
        }
        
        public static string RS_EB_WR1_AbweichungUzuUnenn {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187362), resourceCulture);
            }
        }
        
        public static string RS_EB_WR2_DCAC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187422), resourceCulture);
            }
        }
        
        public static string RS_EB_WR3_Eigenverbrauch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187454), resourceCulture);
            }
        }
        
        public static string RS_EB_WR3_ZusätzlicheAbregelung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187506), resourceCulture);
            }
        }
        
        public static string RS_EB_WR4_Alternativ_VerkabelungGesamt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187572), resourceCulture);
            }
        }
        
        public static string RS_EB_WR4_VerkabelungAC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187652), resourceCulture);
            }
        }
        
        public static string RS_EB_WR5_EingespeisteEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187702), resourceCulture);
            }
        }
        
        public static string RS_EEGUmlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187764), resourceCulture);
            }
        }
        
        public static string RS_EigeneProdukte {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187792), resourceCulture);
            }
        }
        
        public static string RS_Eigenfinanzierung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187830), resourceCulture);
            }
        }
        
        public static string RS_Eigenkapitalrendite {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187874), resourceCulture);
            }
        }
        
        public static string RS_Eigenverbrauch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187922), resourceCulture);
            }
        }
        
        public static string RS_EigenverbrauchOhneLast {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(187960), resourceCulture);
            }
        }

        public static string RS_Eigenverbrauchsabgabe {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188014), resourceCulture);
            }
        }
        
        public static string RS_EigenverbrauchsabgabeImErstenJahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188066), resourceCulture);
            }
        }
        
        public static string RS_Eigenverbrauchsanteil {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188142), resourceCulture);
            }
        }
        
        public static string RS_Eigenverbrauchssteuer {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188194), resourceCulture);
            }
        }
        
        public static string RS_EigenverbrauchStandby {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188246), resourceCulture);
            }
        }
        
        public static string RS_Eigenverbrauchsverguetung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188298), resourceCulture);
            }
        }
        
        public static string RS_EigenverbrauchsverguetungImErstenJahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188358), resourceCulture);
            }
        }
        
        public static string RS_Einbausituation {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188442), resourceCulture);
            }
        }

        public static string RS_Eingabe_der_Modulfläche {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188482), resourceCulture);
            }
        }
        
        public static string RS_Eingangsgroessen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188538), resourceCulture);
            }
        }
        
        public static string RS_Einmalzahlungen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188580), resourceCulture);
            }
        }
        
        public static string RS_EinsatzImInselnetz {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188620), resourceCulture);
            }
        }
        
        public static string RS_Einsparungen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188666), resourceCulture);
            }
        }
        
        public static string RS_Einsparungen_Strombezugskosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188700), resourceCulture);
            }
        }
        
        public static string RS_EinspeiseAbregelung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188770), resourceCulture);
            }
        }
        
        public static string RS_Einspeisephasen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188818), resourceCulture);
            }
        }
        
        public static string RS_Einspeisetarif {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188858), resourceCulture);
            }
        }
        
        public static string RS_Einspeisetarife {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188896), resourceCulture);
            }
        }
        
        public static string RS_EinspeisetarifeNichtUebernommen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(188936), resourceCulture);
            }
        }
        
        public static string RS_Einspeiseverguetung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189008), resourceCulture);
            }
        }
        
        public static string RS_EinspeiseverguetungImErstenJahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189056), resourceCulture);
            }
        }
        
        public static string RS_Einspeisezähler {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189128), resourceCulture);
            }
        }
        
        public static string RS_Einstrahlung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189168), resourceCulture);
            }
        }
        
        public static string RS_Einstrahlung_pro_Modulfläche {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189202), resourceCulture);
            }
        }
        
        public static string RS_EinstrahlungGeneigt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189268), resourceCulture);
            }
        }
        
        public static string RS_EinstrahlungGeneigtOhne {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189316), resourceCulture);
            }
        }
        
        public static string RS_EinstrahlungHor {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189372), resourceCulture);
            }
        }
        
        public static string RS_Einzelpreis {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189412), resourceCulture);
            }
        }
        
        public static string RS_Einzelverbraucher {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189444), resourceCulture);
            }
        }
        
        public static string RS_EinzustellenderCos {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189488), resourceCulture);
            }
        }
        
        public static string RS_Elektrische_Daten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189534), resourceCulture);
            }
        }
        
        public static string RS_ElektrischeDaten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189578), resourceCulture);
            }
        }
        
        public static string RS_ElektrischeKenngroessen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189620), resourceCulture);
            }
        }
        
        public static string RS_EMail {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189676), resourceCulture);
            }
        }
        
        public static string RS_Ende {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189696), resourceCulture);
            }
        }
        
        public static string RS_Energie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Get(189714), resourceCulture);
            }
        }
    }
}
