/*
 * Exposes a set of localized strings as static read-only properties of the partial Resources
 * class, one property per text. Each getter makes two calls in a fixed order. First it asks
 * ProtectedStrings.Decoder.GetString for a resource name, using an integer that is fixed in that
 * getter. Then it hands that name, together with the shared resourceCulture field, to
 * ResourceManager.GetString and returns the result directly. Nothing is cached here, so every
 * property read repeats both calls, and ResourceManager and resourceCulture are the only shared
 * state the getters depend on.
 */
namespace QuareTix.PV.Main.Properties {
    /// <summary>
    ///   Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    /// </summary>
    public partial class Resources {
        
        /// <summary>
        /// Reading RS_GiebelSeiteOst calls ProtectedStrings.Decoder.GetString(193724) and uses the
        /// returned string as the resource name. The property's own name plays no part in the
        /// lookup, so renaming the property leaves the looked-up text unchanged but breaks every
        /// caller.
        /// </summary>
        public static string RS_GiebelSeiteOst {
            // NoInlining tells the JIT never to inline this getter, so each read stays a separate
            // call into the accessor; the same attribute sits on every getter in this class
            // section.
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                // The name must be produced before ResourceManager.GetString runs, since it is the
                // first argument. The culture comes from resourceCulture as it stands at the
                // moment of this read, not as it stood when the class was first used.
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193724), resourceCulture);
            }
        }

        /// <summary>
        /// This identifier spells Giebelseite with a lower-case s, while the one above uses
        /// GiebelSeite. C# is case-sensitive, so callers must match each spelling exactly. The name
        /// comes from Decoder.GetString(193762).
        /// </summary>
        public static string RS_GiebelseiteWest {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193762), resourceCulture);
            }
        }

        /// <summary>
        /// Looks up the name returned for 193802. The getter adds no null check or fallback text,
        /// so whatever ResourceManager.GetString yields reaches the caller as is.
        /// </summary>
        public static string RS_Gitterbauart {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193802), resourceCulture);
            }
        }

        /// <summary>
        /// There is a getter only and no setter, so the text can change only through the resource
        /// data the ResourceManager reads, never by assignment. The argument here is 193836.
        /// </summary>
        public static string RS_Grafisch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193836), resourceCulture);
            }
        }

        /// <summary>
        /// Worked trace: RS_Grau passes 193862 to Decoder.GetString, then the returned name and
        /// resourceCulture go to ResourceManager.GetString, whose result is returned unchanged.
        /// </summary>
        public static string RS_Grau {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193862), resourceCulture);
            }
        }

        /// <summary>
        /// Separate from RS_Grau despite the shared prefix: it uses its own argument, 193880, so
        /// the two texts are looked up independently.
        /// </summary>
        public static string RS_Graumatt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193880), resourceCulture);
            }
        }

        /// <summary>
        /// The integer arguments rise in declaration order through this class section, 193906 here
        /// after 193880 above, and no two getters share one.
        /// </summary>
        public static string RS_Grundverguetung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193906), resourceCulture);
            }
        }

        /// <summary>
        /// Called with 193946. RS_GueltigAb and RS_GueltigabEigenverbrauchsanteil differ in the
        /// casing of Ab and ab as well as in length, and they are unrelated lookups.
        /// </summary>
        public static string RS_GueltigAb {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193946), resourceCulture);
            }
        }

        /// <summary>
        /// The argument 193974 is fixed at compile time; the name returned for it, not this long
        /// identifier, decides which resource entry is read.
        /// </summary>
        public static string RS_GueltigabEigenverbrauchsanteil {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(193974), resourceCulture);
            }
        }

        /// <summary>
        /// Goes through the same two-step path with 194044. Because resourceCulture is read on each
        /// call, changing it between two reads can make them return different localized texts.
        /// </summary>
        public static string RS_GueltigBis {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194044), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 194074. Like every getter here it is static, so it needs no Resources instance and
        /// can be read wherever the class is visible.
        /// </summary>
        public static string RS_GueltigfuerEigenverbrauchsanteil {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194074), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194148. An exception thrown inside Decoder.GetString or
        /// ResourceManager.GetString is not caught here and propagates to whoever read the
        /// property.
        /// </summary>
        public static string RS_Gueltigkeit {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194148), resourceCulture);
            }
        }

        /// <summary>
        /// Looks up the entry named by Decoder.GetString(194180). The getter does no formatting, so
        /// if the text carries placeholders, filling them is up to the caller.
        /// </summary>
        public static string RS_GuidNoMatch {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194180), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194212. Each read pays for both calls again, so a caller reading it inside a
        /// loop repeats the lookup once per iteration.
        /// </summary>
        public static string RS_HaltbarkeitLadeEntladeZyklen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194212), resourceCulture);
            }
        }

        /// <summary>
        /// Returns only the looked-up string for 194278; this getter touches no file or other
        /// resource beyond the ResourceManager call.
        /// </summary>
        public static string RS_HandbuchPVexpressPdf {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194278), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194328, passed as an int literal. The getter takes no parameters, so the same
        /// argument is used on every read.
        /// </summary>
        public static string RS_Hauptprogramm {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194328), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 194364. RS_Hersteller_Eigene below extends this identifier but takes its own
        /// argument, 194394, so changing one entry leaves the other alone.
        /// </summary>
        public static string RS_Hersteller {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194364), resourceCulture);
            }
        }

        /// <summary>
        /// The underscore is part of the name callers must use; the lookup itself depends only on
        /// Decoder.GetString(194394).
        /// </summary>
        public static string RS_Hersteller_Eigene {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194394), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194438, which is 44 above the previous argument and 20 below the next; the
        /// arguments do not follow a fixed step.
        /// </summary>
        public static string RS_Hilfe {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194438), resourceCulture);
            }
        }

        /// <summary>
        /// The identifier contains ü, which C# accepts in names, and callers must use the same
        /// characters to reach this getter. It looks up 194458.
        /// </summary>
        public static string RS_Hin_und_Rück {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194458), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194492. RS_HinweisDegradationUndPreissteigerungsraten below shares this prefix
        /// but is a distinct property with its own lookup.
        /// </summary>
        public static string RS_Hinweis {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194492), resourceCulture);
            }
        }

        /// <summary>
        /// Passes 194516 and returns whatever the manager finds for the resulting name under
        /// resourceCulture.
        /// </summary>
        public static string RS_HinweisDegradationUndPreissteigerungsraten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194516), resourceCulture);
            }
        }

        /// <summary>
        /// Another identifier with a non-ASCII letter, ö. The getter behaves like the others, using
        /// 194610.
        /// </summary>
        public static string RS_Höchster_Sonnenstand {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194610), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194660. Hoehe is spelled with oe here, unlike the ö in the getter above, and
        /// callers must use this exact form.
        /// </summary>
        public static string RS_Hoehe {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194660), resourceCulture);
            }
        }

        /// <summary>
        /// Returns plain text for 194680; any conversion of that text is left to the code that
        /// reads it.
        /// </summary>
        public static string RS_Hoehenwinkel {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194680), resourceCulture);
            }
        }

        /// <summary>
        /// Note Horizon without a t, unlike RS_Horizont below. They are separate getters using
        /// 194714 and 194766.
        /// </summary>
        public static string RS_Horizon_Winkelgrenzen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194714), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 194766. The next several getters begin with the same letters, but each passes its
        /// own argument and none reads this one's result.
        /// </summary>
        public static string RS_Horizont {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194766), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194792. The getter only returns text and reports nothing itself, so showing the
        /// text is left to the caller.
        /// </summary>
        public static string RS_Horizont_konnte_nicht_importiert_werden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194792), resourceCulture);
            }
        }

        /// <summary>
        /// Decoder.GetString(194880) supplies the name. A culture change made through
        /// resourceCulture applies from the next read of this property on.
        /// </summary>
        public static string RS_Horizont_PunktSchonEingegeben {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194880), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 194948. RS_Horizontal and RS_Horizontalwinkel differ only by a suffix, yet
        /// their arguments, 194948 and 194978, are independent of that.
        /// </summary>
        public static string RS_Horizontal {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194948), resourceCulture);
            }
        }

        /// <summary>
        /// Reads the entry for 194978 with the current resourceCulture and passes it straight back.
        /// </summary>
        public static string RS_Horizontalwinkel {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(194978), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195020, the last of the getters whose names start with Horizont.
        /// </summary>
        public static string RS_Horizontlinie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195020), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195056. This identifier is in English while its neighbours are in German, which has
        /// no effect on how the lookup runs.
        /// </summary>
        public static string RS_HourlySimResults {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195056), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195098. For a given resourceCulture, every caller triggers the same two calls
        /// with the same inputs.
        /// </summary>
        public static string RS_IhrAnsprechpartner {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195098), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195144. Both calls run in sequence on the caller's thread, so the read blocks until
        /// ResourceManager.GetString returns.
        /// </summary>
        public static string RS_IhrBearbeiter {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195144), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195180. This is one of several getters here starting with Ihr or Ihre, and each
        /// is an independent lookup.
        /// </summary>
        public static string RS_IhreAngebotsnummer {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195180), resourceCulture);
            }
        }

        /// <summary>
        /// Passes 195226 to Decoder.GetString and the result to ResourceManager.GetString.
        /// </summary>
        public static string RS_IhreKundennummer {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195226), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195268; only the returned name ties this property to its resource entry.
        /// </summary>
        public static string RS_IhreProjektbeschreibungFuerDieGeplantePVAnlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195268), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195370 and returns ResourceManager's result verbatim, without trimming or
        /// formatting.
        /// </summary>
        public static string RS_IhrGewinn {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195370), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195398. The getter only looks up text and performs no check of its own.
        /// </summary>
        public static string RS_IhrProgrammIstNichtRegistriert {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195398), resourceCulture);
            }
        }

        /// <summary>
        /// Looks up the name from 195468 under resourceCulture. For a culture without its own
        /// entry, the result depends on how ResourceManager resolves fallbacks, not on this code.
        /// </summary>
        public static string RS_IhrProjektstandort {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195468), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195514. Reads of this getter and its neighbours are independent, so the order
        /// in which callers use them does not matter.
        /// </summary>
        public static string RS_IhrProjekttitel {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195514), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195554. Short identifiers like this one still go through the full two-step lookup.
        /// </summary>
        public static string RS_Import {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195554), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195576. The getter neither knows nor checks anything about where its text is
        /// used.
        /// </summary>
        public static string RS_ImportMehrereTeilgeneratorenAmMPP {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195576), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195652. RS_InbetriebnahmederAnlage below starts with the same word but passes
        /// 195690.
        /// </summary>
        public static string RS_Inbetriebnahme {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195652), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195690. The getter returns its own text only and does not combine it with
        /// RS_Inbetriebnahme.
        /// </summary>
        public static string RS_InbetriebnahmederAnlage {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195690), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195746. This is a lookup like the others and does not close or change the running
        /// application.
        /// </summary>
        public static string RS_InDerAnwendungIstEinSystemfehlerAufgetretenDieAnwendungMussGeschlossenWerden {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195746), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195908. RS_Info, RS_Information and RS_Information1 are three unrelated lookups
        /// despite their similar names.
        /// </summary>
        public static string RS_Info {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195908), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 195926 and the current resourceCulture. The letters at the end of the identifier do
        /// not change which culture is passed.
        /// </summary>
        public static string RS_InfoKundeDe {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195926), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 195958, kept separate from RS_Information1, whose argument is 195990.
        /// </summary>
        public static string RS_Information {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195958), resourceCulture);
            }
        }

        /// <summary>
        /// The trailing digit only distinguishes the identifier; the lookup uses
        /// Decoder.GetString(195990).
        /// </summary>
        public static string RS_Information1 {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(195990), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196024. The class applies no unit handling or conversion to the returned text.
        /// </summary>
        public static string RS_Innenwiderstand {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196024), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196064. RS_InnoSetUp_MinimaleInstallation follows with 196136, and the two getters
        /// share nothing beyond the pattern.
        /// </summary>
        public static string RS_InnoSetUp_KompletteInstallation {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196064), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196136. Like its partner above, the getter only returns text and performs no
        /// installation step.
        /// </summary>
        public static string RS_InnoSetUp_MinimaleInstallation {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196136), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196206, then passes the resulting name to ResourceManager.GetString.
        /// </summary>
        public static string RS_InselwechselrichterEnergie {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196206), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196268. It is paired by name with the getter above but looked up independently.
        /// </summary>
        public static string RS_InselwechselrichterLeistung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196268), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196332. Callers that stored an earlier result keep that string even after
        /// resourceCulture changes, since only new reads see the change.
        /// </summary>
        public static string RS_Installationskosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196332), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196380. RS_InstallierenSieIhrProgrammErneut below is a different property with
        /// its own argument, 196466.
        /// </summary>
        public static string RS_InstallierenSieBitteDieAnwendungErneut {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196380), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196466. The getter does not act on its text; it only returns it.
        /// </summary>
        public static string RS_InstallierenSieIhrProgrammErneut {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196466), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196540, read afresh on every access.
        /// </summary>
        public static string RS_InstallierteElemente {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196540), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196590. No network access happens in this getter, only the resource lookup.
        /// </summary>
        public static string RS_Internet {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196590), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196616. No connectivity or other check is made here, and only text is returned.
        /// </summary>
        public static string RS_InternetPruefen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196616), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196656 together with the shared resourceCulture.
        /// </summary>
        public static string RS_Internetupdate {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196656), resourceCulture);
            }
        }

        /// <summary>
        /// The identifier contains ü. The getter uses 196694 and, like the rest, returns text only.
        /// </summary>
        public static string RS_InTestversionNichtVerfügbar {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196694), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196758. The next three getters extend this identifier, each with its own
        /// argument.
        /// </summary>
        public static string RS_Investitionen {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196758), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196794, independent of RS_Investitionen above.
        /// </summary>
        public static string RS_Investitionskosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196794), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196840. A change to this entry has no effect on
        /// RS_InvestitionskostengesamtProKWp, which uses 196898.
        /// </summary>
        public static string RS_Investitionskostengesamt {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196840), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196898. Any unit or number inside the text is fixed in the resource data, not
        /// computed here.
        /// </summary>
        public static string RS_InvestitionskostengesamtProKWp {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196898), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 196968. The returned value is whatever the resource entry holds and is not
        /// validated here as a code of any kind.
        /// </summary>
        public static string RS_ISOCodeUSA {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196968), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 196998. RS_Ja and RS_Jan at the end differ by one letter, so a caller that mistypes
        /// one still compiles and gets the other text.
        /// </summary>
        public static string RS_Ja {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(196998), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 197012. This starts a run of getters with the Jaehrliche prefix, each with its
        /// own argument.
        /// </summary>
        public static string RS_JaehrlicheBetriebskosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197012), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 197070 and returns the looked-up string unchanged.
        /// </summary>
        public static string RS_JaehrlicheEinsparunganStromkosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197070), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 197146. It is a separate entry from RS_JaehrlicheStromkosten further down,
        /// which uses 197294.
        /// </summary>
        public static string RS_JaehrlicheKosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197146), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 197188. The text is not formatted with any amounts here.
        /// </summary>
        public static string RS_JaehrlicherCashFlow {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197188), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 197236, read on every access with the current resourceCulture.
        /// </summary>
        public static string RS_JaehrlicherEnergieertrag {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197236), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 197294, unrelated to RS_JaehrlicheKosten despite the shared words.
        /// </summary>
        public static string RS_JaehrlicheStromkosten {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197294), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 197346, looked up through the same two calls as every other getter.
        /// </summary>
        public static string RS_JaehrlicheStromproduktion {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197346), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 197406. The getter returns only the label text; no value is calculated in this
        /// class.
        /// </summary>
        public static string RS_JaehrlicheVerguetungAusDirektvermarktung {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197406), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 197496. RS_Jahr, RS_Jahre, RS_Jahren and RS_JahreOhneKlammern are four
        /// independent entries, so callers must choose the exact property they need.
        /// </summary>
        public static string RS_Jahr {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197496), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 197514, a different entry from RS_Jahr above.
        /// </summary>
        public static string RS_Jahre {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197514), resourceCulture);
            }
        }

        /// <summary>
        /// Argument 197534, with no link to RS_Jahre beyond the similar name.
        /// </summary>
        public static string RS_Jahren {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197534), resourceCulture);
            }
        }

        /// <summary>
        /// Uses 197556. Its text is not derived from RS_Jahre; the two are stored and looked up
        /// separately.
        /// </summary>
        public static string RS_JahreOhneKlammern {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197556), resourceCulture);
            }
        }

        /// <summary>
        /// The last getter here, using 197600, the highest of all the arguments above. This
        /// continues their rising order.
        /// </summary>
        public static string RS_Jan {
            [global::System.Runtime.CompilerServices.MethodImplAttribute(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get {
                return ResourceManager.GetString(ProtectedStrings.Decoder.GetString(197600), resourceCulture);
            }
        }
    }
}
