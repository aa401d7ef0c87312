namespace QuareTix.PV.Main.Properties {
    public partial class Resources {

public static string RS_Titel {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220772)), resourceCulture ); 
			}
		}
		
		
		public static string RS_TitelblattAnzeigen {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220792)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Toleranzbereich {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220838)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Traufe {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220878)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Trialversion {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220900)), resourceCulture ); 
			}
		}
		
		
		public static string RS_TrialversionText {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220934)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Typ {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220976)), resourceCulture ); 
			}
		}
		
		
		public static string RS_U0 {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(220992)), resourceCulture ); 
			}
		}
		
		
		public static string RS_ÜbersichtderEinspeisetarife {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221006)), resourceCulture ); 
			}
		}
		
		
		public static string RS_ÜbersichtderEinspeiseverguetung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221070)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Übersichtsbild_3D_Planung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221142)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Ueberblick {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221202)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberblickUeberAlleKabel {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221232)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Uebergabestelle {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221290)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UebernehmenModulneigungAnzahl {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221330)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberschreitenDerMPPSpannung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221398)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberschreitenDerMPPSpannungAbsolutesMaximum {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221464)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberschreitenDerMPPSpannungRelativesMaximum {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221562)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberschreitenDesEingangsstroms {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221660)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberschreitenDesEingangsstromsAbsolutesMaximum {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221732)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UeberschreitenDesEingangsstromsRelativesMaximum {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221836)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Ueberschusseinspeisung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221940)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UebersichtAnzeigen {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(221994)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Umax {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222040)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Umgebung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222058)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Umin {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222084)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Umsatzsteuer {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222102)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Umweltsteuer {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222136)), resourceCulture ); 
			}
		}
		
		
		public static string RS_und {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222170)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Ungleich {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222186)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Ungueltige_Tarifeingabe {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222212)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnitSystem_Metric {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222268)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnitSystem_US {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222312)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnitSystem_USmetric {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222348)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UntereGrenze {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222396)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnterePruefstelle {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222430)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Unternehmen {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222474)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnterschreitenDerMPPSpannung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222506)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnterschreitenDerMPPSpannungAbsolutesMinimum {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222572)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnterschreitenDerMPPSpannungRelativesMinimum {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222670)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UnverschaltModule {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222768)), resourceCulture ); 
			}
		}
		
		
		public static string RS_UpdateKostenpflichtig {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222812)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Gardazo {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222864)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbleibendeLeistung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222890)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbleibendeLeistungNach {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222940)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verbrauch {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(222998)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchBei {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223026)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verbraucher {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223060)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbraucherEnergie {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223092)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbraucherLeistung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223138)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchKWh {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223186)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchLastabwurf {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223220)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchNicht0 {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223268)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchOhneLastabwurf {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223308)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verbrauchsdeckung_Batteriesystem {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223364)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchSimulation {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223438)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verbrauchskosten {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223486)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerbrauchTheoretisch {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223528)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Vergroeszern {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223578)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verguetung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223612)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerguetungDurchDirektvermarktung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223642)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerguetungImErstenJahr {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223716)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerguetungUndErsparnisse {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223770)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verkleinern {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223828)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verluste {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223860)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verluste_durch {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223886)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verluste_Verschmutzung_der_PV_Module {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(223924)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VermiedeneCO2Emissionen {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224006)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verschaltung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224062)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerschaltungsplanAnzeigen {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224096)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verschattung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224156)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Verschiebefaktor {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224190)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Version {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224232)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Versorger {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224256)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VerzeichnisKannNichtErstelltWerden {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224284)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VideoAuswahl {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224362)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Vollbildmodus {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224396)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Volleinspeisung {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224432)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VolleJahre {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224472)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Vollversion {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224502)), resourceCulture ); 
			}
		}
		
		
		public static string RS_Von {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224534)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VonGAKzuStrang {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224550)), resourceCulture ); 
			}
		}
		
		
		public static string RS_VonTSeckerZuStrang {
		    [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
			get {
				return ResourceManager.GetString((EncryptedStrings.Store.Get(224588)), resourceCulture ); 
			}
		}
	}
}
