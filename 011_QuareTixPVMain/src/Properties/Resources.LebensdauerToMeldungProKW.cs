/*
 * Provides one static read-only string property per resource key in this part of the partial
 * Resources class, and every getter does the same two-step lookup. Each getter first turns a fixed
 * integer id into the key string through HiddenStringTable.Get. It then hands that key and the
 * shared resourceCulture field to the ResourceManager property. That property creates a single
 * KeyFallbackResourceManager on first use, so the first read of any property here sets up the
 * manager for the whole class. Because that manager returns the key when no text is found, a
 * getter whose key has no entry yields the key string rather than null. Nothing is cached per
 * property, so each read repeats both steps under whatever culture is set at that moment.
 */
namespace QuareTix.PV.Main.Properties {
    public partial class Resources {
        
        /// <summary>
        /// RS_Lebensdauer resolves its key from id 201240 and returns the text stored for that key
        /// under resourceCulture. When that field is null, ResourceManager uses the reading
        /// thread's CurrentUICulture at the time of the read.
        /// </summary>
        public static string RS_Lebensdauer {
            // NoInlining stops the JIT from copying this getter's body into its callers. Every
            // read therefore runs this accessor as a separate call and shows up as its own frame
            // in stack traces.
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                // The key from HiddenStringTable.Get is passed as the name argument.
                // ResourceManager.GetString throws ArgumentNullException for a null name, so a
                // null key would surface as that exception rather than as the key-fallback text.
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201240), resourceCulture);
            }
        }
        
        /// <summary>
        /// Worked case: suppose Get(201272) returns a key that neither the chosen culture nor the
        /// neutral resources contain. Then base.GetString yields null, the override's ?? returns
        /// that same key, and this property returns the key string.
        /// </summary>
        public static string RS_Leistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201272), resourceCulture);
            }
        }
        
        /// <summary>
        /// Lookup walks the culture chain. With resourceCulture set to fr-CA, ResourceManager tries
        /// fr-CA resources, then fr, then the neutral resources in the main assembly, and returns
        /// the first text it finds for the key from Get(201298).
        /// </summary>
        public static string RS_Leistung_zu_Nennleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201298), resourceCulture);
            }
        }
        
        /// <summary>
        /// Keys are matched case-sensitively because the manager's IgnoreCase stays at its default
        /// of false. The string returned by Get(201356) must therefore match the resx entry
        /// exactly, including letter case.
        /// </summary>
        public static string RS_Leistung30Min {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201356), resourceCulture);
            }
        }
        
        /// <summary>
        /// The result's type does not show whether text was found. Comparing the result with the
        /// key from Get(201392) reveals a miss, since the fallback returns that key unchanged,
        /// unless the stored text happens to equal the key.
        /// </summary>
        public static string RS_LeistungDesMPPTrackers {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201392), resourceCulture);
            }
        }
        
        /// <summary>
        /// The culture passed is the resourceCulture field itself, the same value the Culture
        /// property exposes. Assigning Resources.Culture therefore changes what this and every
        /// other property in this part returns from their next read on.
        /// </summary>
        public static string RS_Leistungsoptimierer {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201446), resourceCulture);
            }
        }
        
        /// <summary>
        /// If the main assembly carries no neutral .resources for the base name, base.GetString
        /// throws MissingManifestResourceException. The ?? fallback only replaces a null result and
        /// does not catch that exception.
        /// </summary>
        public static string RS_Leistungsverluste_durch_Mismatch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201494), resourceCulture);
            }
        }
        
        /// <summary>
        /// The id is a plain integer literal. Changing 201568 points this property at whatever key
        /// Get returns for the new id, and two properties sharing one id would return the same text
        /// under the same culture.
        /// </summary>
        public static string RS_Leistungsverluste_in_Dioden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201568), resourceCulture);
            }
        }
        
        /// <summary>
        /// A caller that stores the returned string keeps the text of the culture in effect at that
        /// moment. A later culture change reaches that caller only after it reads
        /// RS_Leitungsschutzschalter again.
        /// </summary>
        public static string RS_Leitungsschutzschalter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201632), resourceCulture);
            }
        }
        
        /// <summary>
        /// Non-ASCII letters such as Ü are valid in C# identifiers. The property name plays no part
        /// in the lookup, which uses the key from Get(201686) and resourceCulture alone.
        /// </summary>
        public static string RS_LeitungsschutzschalterÜberprüfen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201686), resourceCulture);
            }
        }
        
        /// <summary>
        /// Reading this property before anything else in Resources triggers the ResourceManager
        /// getter. That getter creates the KeyFallbackResourceManager and stores it in resourceMan
        /// for all later reads of any Resources property.
        /// </summary>
        public static string RS_LeitungsverlustBeiSTC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201760), resourceCulture);
            }
        }
        
        /// <summary>
        /// ResourceManager keeps the resource sets it has loaded per culture, so later reads for
        /// the same culture avoid reloading them. Get(201812) and the key lookup still run on every
        /// access.
        /// </summary>
        public static string RS_LeitungsverlustDesWechselrichtersBeiSTC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201812), resourceCulture);
            }
        }
        
        /// <summary>
        /// When resourceCulture is null, the culture is taken per call. Two threads with different
        /// CurrentUICulture values reading RS_LetzteProjekte at the same time can therefore receive
        /// texts in different languages.
        /// </summary>
        public static string RS_LetzteProjekte {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201900), resourceCulture);
            }
        }
        
        /// <summary>
        /// Example: with resourceCulture null and CurrentUICulture en-US, the key from Get(201938)
        /// is sought in en-US, then en, then the neutral resources. The first hit wins, and a miss
        /// everywhere yields the key.
        /// </summary>
        public static string RS_LetzteSeite {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201938), resourceCulture);
            }
        }
        
        /// <summary>
        /// The property is static on a public class, so callers read it as
        /// Resources.RS_LicenseServerMsg_ContractIsNotValid without an instance. The internal
        /// constructor prevents creating one from outside the assembly, and static access needs
        /// none.
        /// </summary>
        public static string RS_LicenseServerMsg_ContractIsNotValid {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(201970), resourceCulture);
            }
        }
        
        /// <summary>
        /// Member names must be unique across all parts of the partial Resources class, so a second
        /// property with this name in another part would stop the build. Reusing id 202050 in a
        /// different property is not a compile error.
        /// </summary>
        public static string RS_LicenseServerMsg_ContractIsValidButEnds {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202050), resourceCulture);
            }
        }
        
        /// <summary>
        /// If the resx holds an empty string for the key, base.GetString returns that empty string,
        /// which is not null. The ?? keeps it, and this property returns an empty string rather
        /// than the key.
        /// </summary>
        public static string RS_LicenseServerMsg_LicenseHardwareChanged {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202138), resourceCulture);
            }
        }
        
        /// <summary>
        /// GetString works only with string entries. If the key names an entry stored as some other
        /// object type, ResourceManager throws InvalidOperationException instead of returning text
        /// or the key.
        /// </summary>
        public static string RS_LicenseServerMsg_LicenseIsLocked {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202226), resourceCulture);
            }
        }
        
        /// <summary>
        /// The attribute sits on the get accessor rather than on the property because
        /// MethodImplAttribute applies to methods. The accessor is the method the compiler emits
        /// for the property.
        /// </summary>
        public static string RS_LicenseServerMsg_LicenseNotFound {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202300), resourceCulture);
            }
        }
        
        /// <summary>
        /// C# evaluates the ResourceManager getter before the call's arguments. On a first read the
        /// manager is therefore created before Get(202374) runs, and an exception thrown by Get
        /// still leaves resourceMan set.
        /// </summary>
        public static string RS_LicenseServerMsg_Success {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202374), resourceCulture);
            }
        }
        
        /// <summary>
        /// Arguments are evaluated left to right, so resourceCulture is read only after Get(202432)
        /// returns. The culture in effect at that moment is the one this lookup uses.
        /// </summary>
        public static string RS_LicenseServerMsg_Undefined {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202432), resourceCulture);
            }
        }
        
        /// <summary>
        /// No argument checks or formatting happen in the getter, and the text comes back exactly
        /// as stored. Any formatting or insertion of values into it is left to the caller.
        /// </summary>
        public static string RS_Lieferbar {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202494), resourceCulture);
            }
        }
        
        /// <summary>
        /// The base name given to the manager at creation fixes which embedded resources are
        /// searched. The key from Get(202522) is looked up under that base name and no other resx.
        /// </summary>
        public static string RS_LinkPhotoPlan {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202522), resourceCulture);
            }
        }
        
        /// <summary>
        /// A text found in a satellite assembly for the requested culture takes precedence over the
        /// neutral text. RS_Liter can therefore differ between cultures even though the getter's
        /// code is the same for all of them.
        /// </summary>
        public static string RS_Liter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202558), resourceCulture);
            }
        }
        
        /// <summary>
        /// Because a missing entry falls back to the key, concatenating or formatting the result of
        /// RS_LizenzvertragPdf does not run into a null.
        /// </summary>
        public static string RS_LizenzvertragPdf {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202578), resourceCulture);
            }
        }
        
        /// <summary>
        /// RS_Mai and RS_Mail differ by one letter in their names but read different ids, 202620
        /// and 202636. The ids, not the names, decide which text each property returns.
        /// </summary>
        public static string RS_Mai {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202620), resourceCulture);
            }
        }
        
        public static string RS_Mail {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202636), resourceCulture);
            }
        }
        
        public static string RS_Mar {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202654), resourceCulture);
            }
        }
        
        /// <summary>
        /// GetString(string, CultureInfo) is virtual, and resourceMan is created as
        /// KeyFallbackResourceManager. The override therefore runs here even though the
        /// ResourceManager property is typed as the base class.
        /// </summary>
        public static string RS_MaxBatterieladestrom {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202670), resourceCulture);
            }
        }
        
        /// <summary>
        /// With resourceCulture set to CultureInfo.InvariantCulture, the lookup for the key from
        /// Get(202720) goes straight to the neutral resources and skips every satellite assembly.
        /// </summary>
        public static string RS_MaxEingangsleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202720), resourceCulture);
            }
        }
        
        /// <summary>
        /// A culture with no satellite assembly is not an error. The lookup for Get(202768) moves
        /// on to the parent culture and, at the end of the chain, to the neutral resources.
        /// </summary>
        public static string RS_MaxEingangsstrom {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202768), resourceCulture);
            }
        }
        
        public static string RS_MaxEintraege {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202810), resourceCulture);
            }
        }
        
        /// <summary>
        /// Reading this property does not load or cache the texts of other properties. The resource
        /// set opened for the culture is, however, reused by later lookups of any key in that
        /// culture.
        /// </summary>
        public static string RS_MaxEntladeL_ÜberNennleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202844), resourceCulture);
            }
        }
        
        public static string RS_MaxGesamtverlustBeiSTC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202910), resourceCulture);
            }
        }
        
        /// <summary>
        /// If only the neutral resx has the key from Get(202964), every culture returns the neutral
        /// text. Culture fallback reaches the neutral resources before the key-as-text rule ever
        /// applies.
        /// </summary>
        public static string RS_MaximalePVEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(202964), resourceCulture);
            }
        }
        
        public static string RS_MaximalePVLeistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203008), resourceCulture);
            }
        }
        
        /// <summary>
        /// A long property name costs nothing at run time, because the manager compares the string
        /// from Get(203054) against resx entries. Renaming this property therefore needs no change
        /// to the resx.
        /// </summary>
        public static string RS_MaximalerDimensionierungsfaktor {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203054), resourceCulture);
            }
        }
        
        public static string RS_MaxLadeL_ÜberNennleistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203126), resourceCulture);
            }
        }
        
        public static string RS_MaxMPPSpannung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203186), resourceCulture);
            }
        }
        
        public static string RS_MaxSOC {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203224), resourceCulture);
            }
        }
        
        public static string RS_MaxSystemSpannung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203246), resourceCulture);
            }
        }
        
        /// <summary>
        /// This getter and the next two differ only in their ids, 203290, 203314 and 203338. The
        /// digits in their names play no part in the lookup.
        /// </summary>
        public static string RS_McBox12 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203290), resourceCulture);
            }
        }
        
        public static string RS_McBox36 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203314), resourceCulture);
            }
        }
        
        public static string RS_McBox6 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203338), resourceCulture);
            }
        }
        
        public static string RS_MechanischeDaten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203360), resourceCulture);
            }
        }
        
        public static string RS_MechanischeGroessen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203402), resourceCulture);
            }
        }
        
        public static string RS_MehrAls {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203450), resourceCulture);
            }
        }
        
        public static string RS_MehrAlsXJahre {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203474), resourceCulture);
            }
        }
        
        public static string RS_MehrAlsXWechselrichtergruppen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203510), resourceCulture);
            }
        }
        
        public static string RS_MehrDetails {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203578), resourceCulture);
            }
        }
        
        public static string RS_MehrereSeiten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203610), resourceCulture);
            }
        }
        
        public static string RS_Meldung_1PhasigeSysteme {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203646), resourceCulture);
            }
        }
        
        public static string RS_Meldung_3PhasigeSysteme {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203702), resourceCulture);
            }
        }
        
        public static string RS_Meldung_Anzahl2Phasig {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203758), resourceCulture);
            }
        }
        
        /// <summary>
        /// resourceCulture is a single static field. Setting Resources.Culture on one thread
        /// changes the language every thread gets from this property, unlike CurrentUICulture,
        /// which is set per thread.
        /// </summary>
        public static string RS_Meldung_BatterieschonbetriebStufe3 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203810), resourceCulture);
            }
        }
        
        public static string RS_Meldung_Batteriespannung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203888), resourceCulture);
            }
        }
        
        public static string RS_Meldung_ClusterNetzspannung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(203946), resourceCulture);
            }
        }
        
        public static string RS_Meldung_ClustersDeckenVerbrauchNicht {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204010), resourceCulture);
            }
        }
        
        public static string RS_Meldung_ClustersVerbrauch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204092), resourceCulture);
            }
        }
        
        /// <summary>
        /// Calling Resources.ResourceManager.GetString with the key from Get(204152) and an
        /// explicit culture fetches this text in another language. It does so without touching the
        /// shared resourceCulture.
        /// </summary>
        public static string RS_Meldung_DreiPhasigerWRbeiEinphasigemNetz {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204152), resourceCulture);
            }
        }
        
        public static string RS_Meldung_MaxLadeStrom {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204242), resourceCulture);
            }
        }
        
        public static string RS_Meldung_MultiClusterSysteme {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204292), resourceCulture);
            }
        }
        
        public static string RS_Meldung_Zusatzgenerator_Netzspannung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204356), resourceCulture);
            }
        }
        
        public static string RS_Meldung_ZusatzgeneratorNichtEmpfohlen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204438), resourceCulture);
            }
        }
        
        public static string RS_Meldung_ZusatzgeneratorNichtZulässig {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204522), resourceCulture);
            }
        }
        
        /// <summary>
        /// Each getter reaches the manager through the ResourceManager property rather than through
        /// resourceMan directly. That ensures the lazy creation has run before GetString is called.
        /// </summary>
        public static string RS_Meldung_ZuVielCluster {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204604), resourceCulture);
            }
        }
        
        public static string RS_MeldungBatterieLeer {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204656), resourceCulture);
            }
        }
        
        public static string RS_MeldungBatterieUeberlastet {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204704), resourceCulture);
            }
        }
        
        public static string RS_MeldungDerAusgewaehlteBatteriewechselrichterKannNichtInEinem {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204766), resourceCulture);
            }
        }
        
        public static string RS_MeldungDerEingegebeneGeneratorstromLiegtNichtIm {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(204896), resourceCulture);
            }
        }
        
        public static string RS_MeldungDieAnzahlDerParallelGeschaltetenBatteriewechselrichter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205000), resourceCulture);
            }
        }
        
        public static string RS_MeldungDieMaximalZulaessigeKapazitaetsdifferenz {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205132), resourceCulture);
            }
        }
        
        public static string RS_Meldungen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205236), resourceCulture);
            }
        }
        
        public static string RS_MeldungEsDuerfenNichtMehrAlsDreiBatteriestraengeParallel {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205264), resourceCulture);
            }
        }
        
        public static string RS_MeldungGenUeberlastet {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205386), resourceCulture);
            }
        }
        
        public static string RS_MeldungIstNichtMitDerGewaehltenMCBoxEinsetzbar {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205438), resourceCulture);
            }
        }
        
        public static string RS_MeldungKeinVerbrauch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205540), resourceCulture);
            }
        }
        
        public static string RS_MeldungMaxACStrom {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205590), resourceCulture);
            }
        }
        
        public static string RS_MeldungMcBoxZuKlein {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205634), resourceCulture);
            }
        }
        
        /// <summary>
        /// Digits in the property name, such as 48, are part of the identifier only. The returned
        /// text is whatever the entry for the key from Get(205682) holds in the chosen culture.
        /// </summary>
        public static string RS_MeldungProKWpPVLeistungWerdenMindestens48KWhBatterieenergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205682), resourceCulture);
            }
        }
        
        /// <summary>
        /// A new property added to this part should follow the same shape: a name unique across all
        /// parts of Resources, an id for Get, and the same GetString call. That keeps the key
        /// fallback and resourceCulture in effect for it.
        /// </summary>
        public static string RS_MeldungProKWSunnyIslandSolltenMindestenZweiKWhBatterieenergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(HiddenStrings.HiddenStringTable.Get(205810), resourceCulture);
            }
        }
    }
}
