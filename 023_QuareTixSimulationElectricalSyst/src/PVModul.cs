/*
 * Models one photovoltaic module under shading that changes over time. A table of horizontal and
 * vertical shading percentages over the seconds of a year is looked up for a given time. The
 * result becomes a count of shaded diode rows, which is used to build this module's U-I curve from
 * the reference module's direct and diffuse curves.
 * Modul_Konstruierte_TemperaturKomponenteInizialisieren must run first, because it caches the row
 * count, orientation, cell type and loss factors that the later methods read. Each pre_berechnung
 * call rebuilds UvonIKennlinie, UvonIKennlinieDiffus, RatioGlobalAbschattung and Pmpp, and
 * Berechne_Verlustanteil and CalculateLeistungsoptimiererKennlinie then work from that last Pmpp
 * and curve. IsoInterpolation is a curve that interpolates the product x times y between points
 * and divides it by x, which gives segments of constant power.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Enthält die Abschattungsdaten eines Moduls und Infos über die Reihenanordnung/Verschaltung der Module (PVFeld, Strang)
    /// </summary>
    public class PVModul : SubComponent
    {
        /// <summary>
        /// Equals 31536000, the same year length that
        /// Ermittle_Abschattungsaktualzustand_alte_Parameter writes as a literal when it wraps
        /// times into one year.
        /// </summary>
        private const Int32 SEKUNDEN_PRO_JAHR = 365 * 24 * 60 * 60; // in Sekunden

        #region Felder

        public Parameter<String> Ref;
        public Parameter<String> PVFeld;
        public Parameter<Int32> Strang;

        /// <summary>
        /// Time of each shading row in seconds within the year. The row lookup scans it in index
        /// order and expects rising values.
        /// </summary>
        public ParameterArray<Int32> ZeitReihe;
        /// <summary>
        /// Each row is divided by 100 when read, so 50 becomes a degree of 0.5. Index 0 of the
        /// lookup result comes from this array, and GibtEsBeschattungsdaten counts only a length
        /// above one as shading data.
        /// </summary>
        public ParameterArray<SByte> AbschattungsgradHorizontal;                ///< in Prozent(!!!!)
        /// <summary>
        /// Read from the same row as the horizontal value and returned at index 1 of the lookup,
        /// again divided by 100.
        /// </summary>
        public ParameterArray<SByte> AbschattungsgradVertikal;                  ///< in Prozent(!!!!)
        /// <summary>
        /// Fraction by which the diffuse curve's voltages shrink and the diffuse share of
        /// RatioGlobalAbschattung drops; 0.2 keeps 80 percent.
        /// </summary>
        public Parameter<Double> AbschattungDiffus;                             ///< Faktor 0 bis 1

        /// <summary>
        /// Supplies the module data (diode count, orientation, cell type, loss values, irradiance)
        /// and the reference direct and diffuse curves. It must be set before the initialization
        /// method runs.
        /// </summary>
        public IRefModul RefMod;

        /// <summary>
        /// Current curve of this module, with voltages as x and currents as y, rebuilt by each
        /// pre_berechnung call. CalculateLeistungsoptimiererKennlinie can replace it with an
        /// IsoInterpolation.
        /// </summary>
        public LinearInterpolation UvonIKennlinie;
        /// <summary>
        /// Reference diffuse curve with its voltages scaled by (1 - AbschattungDiffus). It keeps
        /// its last value when the reference module has no diffuse curve.
        /// </summary>
        public LinearInterpolation UvonIKennlinieDiffus;
        /// <summary>
        /// Holds the curve that UvonIKennlinie had before CalculateLeistungsoptimiererKennlinie
        /// replaced it. Berechne_Verlustanteil reads it when a power optimizer is used.
        /// </summary>
        public LinearInterpolation UvonIKennlinieVerdecktDurchLeistungsoptimierer;

        public Double Pmpp;     // Leistung im maximum power point

        /// <summary>
        /// Share of irradiance left after shading. The diffuse part and the direct part are mixed
        /// by the reference module's diffuse ratio.
        /// </summary>
        public Double RatioGlobalAbschattung;

        /// <summary>
        /// Stays 1.0 in this class. It scales the negative fallback current of the partial-shading
        /// curves and the shaded-row count in Berechne_Verlustanteil.
        /// </summary>
        Double GrundGeneratorAusgabewertFaktor = 1.0;

        #region Zwischenergebnisse
        /// <summary>
        /// True when the reference module's string orientation is "H". It decides which shading
        /// degree is split into diode-row steps.
        /// </summary>
        private Boolean ZellenKonfigQH_Reihenverschaltung;
        /// <summary>
        /// True for cell type IDs 0, 1 and 7, which select Beschattungsangepasste_GesamtKennlinie;
        /// the other types take the V2 curve.
        /// </summary>
        private Boolean ZellenTypEinDiodenErsatzSchaltbildVerwenden;
        /// <summary>
        /// Diode row count n, taken from NoOfDiodes and truncated to an integer. The row counter
        /// returns -1 when it is below 1.
        /// </summary>
        private Int32 Anzahl_der_Dioden_Reihen = 0;
        /// <summary>
        /// Row index kept between lookups, so that rising times resume the scan instead of starting
        /// over.
        /// </summary>
        private Int32 LastIndexBeschattung = 0;
        private Int32 AnzahlEintraegeBeschattung;
        /// <summary>
        /// Current factor taken off unshaded and fully shaded curves. It is 0 when shading data
        /// exist and the module's Ver_Dioden value otherwise.
        /// </summary>
        private Double Pv_modul_spannungsdifferenz_ueber_einer_diode;
        /// <summary>
        /// The module's Ver_Herstellerangaben value, applied as a current factor only when
        /// ist_es_Tag is false.
        /// </summary>
        private Double _andere_Beschattung;
        #endregion

        #endregion

        /// <summary>
        /// Registers PVGenerator as a user type, then creates the parameters under fixed names with
        /// their value contexts. Nothing is read from the reference module yet.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public PVModul(Component parent, String name)
            : base(parent, name)
        {
            TypesOfComponentThatUseThisClass.Add(typeof(PVGenerator));   // muss vor dem Anlegen der AktionsKnoten kommen

            #region Erstelle die Parameter/Felder

            this.Ref = new Parameter<String>(this, "Pv-Modul", GuidContext.Instance);                                                           // Verweis auf ein bestimmtes Modul

            this.PVFeld = new Parameter<String>(this, "PV-Feld", IndikatorString.Instance);                                                           // Kennzeichnung der Reihenanordnung der Module

            this.Strang = new Parameter<Int32>(this, "Strang", NumberOf.Instance);

            this.ZeitReihe = new ParameterArray<Int32>(this, "ZeitReihe", TimeContext.Instance);                                                           // Zeitpunkte im Jahr in Sekunden

            this.AbschattungsgradHorizontal = new ParameterArray<SByte>(this, "AbschattungsgradHorizontal", Faktor0bis1.Instance);    // Diese Faktoren nennen sich auch Shading factor (je nachdem, aus welchen Dokumentationen man die Modellierunge von PV-Anlagen entnimmt)

            this.AbschattungsgradVertikal = new ParameterArray<SByte>(this, "AbschattungsgradVertikal", Faktor0bis1.Instance);      // Diese Faktoren nennen sich auch Shading factor (je nachdem, aus welchen Dokumentationen man die Modellierunge von PV-Anlagen entnimmt)

            this.AbschattungDiffus = new Parameter<Double>(this, "Abschattung diffus (%)", Faktor0bis1.Instance);                      // Diese Faktoren nennen sich auch Shading factor (je nachdem, aus welchen Dokumentationen man die Modellierunge von PV-Anlagen entnimmt)

            #endregion

        }

        /// <summary>
        /// Die noetigsten Infos zum Modul werden vom RefModul gesammelt. 
        /// Weiterhin initialisiert diese Methode noch einige Zwischenergebnisse
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void Modul_Konstruierte_TemperaturKomponenteInizialisieren()
        {
            // Cached once and used as the scan bound of the lookup, so a later change of the
            // series length is not seen by the scan.
            AnzahlEintraegeBeschattung = ZeitReihe.Value.Length;

            // Kennzeichnung der Reihenanordnung der Module
            ZellenKonfigQH_Reihenverschaltung = RefMod.Modul.StringOrientation.Value.Equals("H");

            // Anzahl der Diodenreihen im Modul
            Anzahl_der_Dioden_Reihen = (Int32)RefMod.Modul.NoOfDiodes.Value;

            // Cell types 0, 1 and 7 use the one-diode curve builder; every other ID goes to the V2
            // builder.
            if ((RefMod.Modul.CellTypeID.Value == 0) || (RefMod.Modul.CellTypeID.Value == 1) || (RefMod.Modul.CellTypeID.Value == 7))
            {
                ZellenTypEinDiodenErsatzSchaltbildVerwenden = true;
            }
            else
            {
                ZellenTypEinDiodenErsatzSchaltbildVerwenden = false;
            }

            // With a shading table the flat diode factor is 0, because the curves carry the
            // shading. Without one, Ver_Dioden reduces the current instead.
            if (GibtEsBeschattungsdaten())
            {
                Pv_modul_spannungsdifferenz_ueber_einer_diode = 0;
            }
            else
            {
                Pv_modul_spannungsdifferenz_ueber_einer_diode = RefMod.Modul.Ver_Dioden.Value;
            }

            _andere_Beschattung = (RefMod.Modul.Ver_Herstellerangaben.Value);
        }

        /// <summary>
        /// Berechnet die an die aktuelle Abschattung angepasste U-I-Kennlinie des Moduls
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void pre_berechnung_der_aktuellen_gesamt_erstmal_UI_Kennlinienabschattung(double NGMittlereGlobaleBestrahlungA, Double NGUmgebungsTemperaturC, Boolean ist_es_Tag)
        {
            // The first argument is handled as a time in seconds and wrapped into one year inside
            // the lookup. Index 0 is the horizontal degree and index 1 the vertical one.
            double[] AbschattungEinstellungen = Ermittle_Abschattungsaktualzustand_alte_Parameter(NGMittlereGlobaleBestrahlungA, NGUmgebungsTemperaturC);
            double Abschattungsgrad = AbschattungEinstellungen[0];
            double Abschattungsgrad2 = AbschattungEinstellungen[1];

            // The vertical degree goes first, matching the parameter order of the row counter.
            var ZeilenLuecke1 = Berechne_Anzahl_abgeschatteter_Reihen(Abschattungsgrad2, Abschattungsgrad, Anzahl_der_Dioden_Reihen, ZellenKonfigQH_Reihenverschaltung);

            // A reference module without irradiance (dark beside a lit one) has no diffuse share.
            var p = RefMod.Modul.Einstrahlung > 0 ? RefMod.Modul.DiffusEinstrahlung / RefMod.Modul.Einstrahlung : 0;
            // Example: diffuse ratio p = 0.3, AbschattungDiffus = 0.2, horizontal 0.5 and vertical
            // 0.4 give 0.3 * 0.8 + 0.7 * (1 - 0.2) = 0.80. The direct part is reduced by the
            // product of both degrees.
            RatioGlobalAbschattung = p * (1 - AbschattungDiffus.Value) + (1.0 - p) * (1 - Abschattungsgrad * Abschattungsgrad2);

            // This must run before the curve builders, which read UvonIKennlinieDiffus in the
            // fully and partly shaded cases.
            if (RefMod.UvonIKennlinieDiffus != null)
            {
                UvonIKennlinieDiffus = Berechne_eine_Diffusstrahlungspausschalierung(RefMod.UvonIKennlinieDiffus, AbschattungDiffus.Value);
            }

            if (ZellenTypEinDiodenErsatzSchaltbildVerwenden)
            {
                // GrundGeneratorAusgabewertFaktor goes in as the per-row fallback current. A
                // shaded part with no positive diffuse current therefore counts as minus 1 times
                // the shaded row count.
                UvonIKennlinie = Beschattungsangepasste_GesamtKennlinie(RefMod.UvonIKennlinie, UvonIKennlinieDiffus, ZeilenLuecke1, Anzahl_der_Dioden_Reihen, GrundGeneratorAusgabewertFaktor, ist_es_Tag);
            }
            else
            {
                // The V2 builder also gets both degrees and the orientation, because it compresses
                // the voltages of the shaded rows by the relevant degree.
                UvonIKennlinie = Beschattungsangepasste_GesamtKennlinieV2(
                                                            Abschattungsgrad2, Abschattungsgrad,
                                                                ZellenKonfigQH_Reihenverschaltung,
                                                                    RefMod.UvonIKennlinie,
                                                                        UvonIKennlinieDiffus,
                                                                            ZeilenLuecke1, Anzahl_der_Dioden_Reihen,
                                                                            GrundGeneratorAusgabewertFaktor, ist_es_Tag);
            }
        }


        /// <summary>
        /// Only the voltages are scaled by (1 - AbschattungDiffus) and the current values are kept,
        /// so with 0.2 a point at 40 V moves to 32 V at the same current. The source arrays are not
        /// written.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private LinearInterpolation Berechne_eine_Diffusstrahlungspausschalierung(LinearInterpolation kennlinie, Double AbschattungDiffus)
        {
            double[] Spannungen = kennlinie.xWerte;
            double[] Stromstaerken = kennlinie.yWerte;

            double[] neueSpannungen = new double[Spannungen.Length];
            for (int i = 0; i < Spannungen.Length; i++)
            {
                neueSpannungen[i] = Spannungen[i] * (1 - AbschattungDiffus);
            }
            return new LinearInterpolation(neueSpannungen, Stromstaerken);
        }

        /// <summary>
        /// Prüft, ob zum gegebenen Zeitpunkt beide Abschattungsgrade größer 0 sind
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal Boolean Ergebnis_ist_mit_Abschattung_groesser0(double NGMittlereGlobaleBestrahlungA, Double NGUmgebungsTemperaturC)
        {
            // Both degrees must reach 0.001, so shading on only one axis counts as none. The row
            // counter uses the same threshold.
            double[] AbschattungEinstellungen = Ermittle_Abschattungsaktualzustand_alte_Parameter(NGMittlereGlobaleBestrahlungA, NGUmgebungsTemperaturC);
            double Abschattungsgrad = AbschattungEinstellungen[0];
            double Abschattungsgrad2 = AbschattungEinstellungen[1];

            if ((Abschattungsgrad < 0.001d) || (Abschattungsgrad2 < 0.001d))
                return false;
            else
                return true;
        }

        /// <summary>
        /// gibt die beiden Abschattungsgrade (horizontal, vertikal) als Faktor 0 bis 1 aus
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double[] Ermittle_Abschattungsaktualzustand_alte_Parameter(double NGMittlereGlobaleBestrahlungA, double NGUmgebungsTemperaturC)
        {
            // im Sekundenformat
            // Jahreslänge ist: 365 * 24 * 60 * 60  = 31536000
            while (NGMittlereGlobaleBestrahlungA < 0)
                NGMittlereGlobaleBestrahlungA += 31536000d;
            // Folds any time into [0, 31536000). For example, -3600 becomes 31532400, and one year
            // plus 10 s becomes 10 s.
            while (NGMittlereGlobaleBestrahlungA >= 31536000)
                NGMittlereGlobaleBestrahlungA -= 31536000d;

            // NoHintenBegrenzung receives the horizontal percentage and NoVorneBegrenzung the
            // vertical percentage of the chosen row.
            double NoVorneBegrenzung = 0;
            double NoHintenBegrenzung = 0;

            int isschleifenabbruch = 0;

            // Anzahl der Einträge in den Beschattungstabellen
            int LaengeBeschattung = ZeitReihe.Value.Length;

            // Times after the last row take that row's values and leave the cached index
            // untouched. An empty series indexes -1 here and throws.
            if (NGMittlereGlobaleBestrahlungA > ZeitReihe.Value[LaengeBeschattung - 1])
            {

                double[] abschattung = new double[2];
                abschattung[0] = (double)AbschattungsgradHorizontal.Value[LaengeBeschattung - 1] / 100.0d;
                abschattung[1] = (double)AbschattungsgradVertikal.Value[LaengeBeschattung - 1] / 100d;
                return abschattung;
            }


            // The scan resumes at the index cached by the previous call. A time lying before
            // the cached row restarts the scan at the first row.
            if (LastIndexBeschattung >= AnzahlEintraegeBeschattung || (LastIndexBeschattung > 0 && ZeitReihe.Value[LastIndexBeschattung - 1] > NGMittlereGlobaleBestrahlungA))
            {
                LastIndexBeschattung = 0;
            }
            // Rows act as steps and are not interpolated. An exact time match takes that row;
            // otherwise the row before the first later time applies.
            int i = LastIndexBeschattung; ;
            for (; i < AnzahlEintraegeBeschattung; i++)
            {
                if (ZeitReihe.Value[i] == NGMittlereGlobaleBestrahlungA)
                {
                    NoHintenBegrenzung = AbschattungsgradHorizontal.Value[i];
                    NoVorneBegrenzung = AbschattungsgradVertikal.Value[i];
                    LastIndexBeschattung = i;
                    break;
                }
                else if (ZeitReihe.Value[i] > NGMittlereGlobaleBestrahlungA)
                {
                    // A time before the first row takes the last row, wrapping over the year end.
                    int vorher = i > 0 ? i - 1 : LaengeBeschattung - 1;
                    NoHintenBegrenzung = AbschattungsgradHorizontal.Value[vorher];
                    NoVorneBegrenzung = AbschattungsgradVertikal.Value[vorher];
                    // The cache points at the later row, so the next call resumes there unless its
                    // time lies before the row in front of it. Example: times 0, 3600 and 7200
                    // with t = 5000 take row 1 and cache 2; t = 6000 then starts at row 2.
                    LastIndexBeschattung = i;
                    break;
                }
                // The guard allows as many scanned rows as the series holds.
                isschleifenabbruch = isschleifenabbruch + 1;
                if (isschleifenabbruch > AnzahlEintraegeBeschattung)
                {
                    throw new Exception("Die Zeitreihe stimmt nicht, es ist kein Wert abgespeichert, der die aktuelle Zeit einschließt");
                }
            }

            // If the scan ends without a break, both degrees stay 0.
            double[] retabschattung = new double[2];
            retabschattung[0] = NoHintenBegrenzung / 100d;
            retabschattung[1] = NoVorneBegrenzung / 100d;
            return retabschattung;
        }



        /// <summary>
        /// Returns the shaded diode-row count for a time, as Berechne_Verlustanteil uses it. The
        /// call also moves the lookup cache.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal int Berechnung_NeueAbschattungsKurveAnWelcherDatenzeile(double NGMittlereGlobaleBestrahlungA, double NGUmgebungsTemperaturC)
        {
            double[] abschattung = Ermittle_Abschattungsaktualzustand_alte_Parameter(NGMittlereGlobaleBestrahlungA, NGUmgebungsTemperaturC);
            double Abschattungsgrad = abschattung[0];
            double Abschattungsgrad2 = abschattung[1];

            int L = Berechne_Anzahl_abgeschatteter_Reihen(Abschattungsgrad2, Abschattungsgrad, Anzahl_der_Dioden_Reihen, ZellenKonfigQH_Reihenverschaltung);
            return L;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private int Berechne_Anzahl_abgeschatteter_Reihen(double NGAbschattungsgrad2, double NGAbschattungsgrad, int anzahl_der_Dioden_Reihen, bool ZellenKonfigQH_Reihenverschaltung)
        {

            // Either degree under 0.001 means no shaded row. A module without diode rows reports
            // -1, which both curve builders answer with the diffuse curve.
            if ((NGAbschattungsgrad2 < 0.001d) || (NGAbschattungsgrad < 0.001d)) { return 0; }

            if (anzahl_der_Dioden_Reihen < 1d) { return -1; }

            double minInAbschattung1Vollverschaltungsspruengen = 0.0;
            double minInAbschattung2Vollverschaltungsspruengen = 0.0;

            // Bestimme die Unterteilung bzw. Diskretisierung der Verschaltungsanzahl im Modul
            if (ZellenKonfigQH_Reihenverschaltung == true)
            {
                // With "H" orientation the horizontal degree is split into 1/n steps and the
                // vertical one counts as a single step; otherwise the roles swap.
                minInAbschattung1Vollverschaltungsspruengen = (1.0d * 1d);
                minInAbschattung2Vollverschaltungsspruengen = (1.0d * 1d) / anzahl_der_Dioden_Reihen;
            }
            else
            {
                minInAbschattung1Vollverschaltungsspruengen = (1.0d * 1d) / anzahl_der_Dioden_Reihen;
                minInAbschattung2Vollverschaltungsspruengen = (1.0d * 1d);

            }

            // Berechne die Verschaltungsanzahl im Modul
            double NoAbschattungsgrad1 = Math.Ceiling(NGAbschattungsgrad2 / minInAbschattung1Vollverschaltungsspruengen);
            // Example with n = 3: orientation H with horizontal 0.4 and vertical 0.5 gives
            // ceil(1.2) = 2 and ceil(0.5) = 1, so 2 rows. The other orientation gives ceil(1.5) =
            // 2 and ceil(0.4) = 1, also 2. For degrees up to 1 the result lies between 1 and n.
            double NoAbschattungsgrad2 = Math.Ceiling(NGAbschattungsgrad / minInAbschattung2Vollverschaltungsspruengen);

            // Gib die groeßte Anzahl der Verschaltung zurueck
            return (int)(Math.Max(NoAbschattungsgrad1, NoAbschattungsgrad2));
        }

        /// <summary>
        /// L selects the case. 0 scales the direct curve; -1, or L equal to the row count, scales
        /// the diffuse curve; any other value mixes both by row share. Each built point also
        /// updates Pmpp.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private LinearInterpolation Beschattungsangepasste_GesamtKennlinie(LinearInterpolation UvonIKennlinie,
                                                                            LinearInterpolation UvonIKennlinieDiffus,
                                                                            int L, int anzahl_der_Verschaltungsorientierung,
                                                                            double WirkungsgradRefWandlerI2I, bool ist_es_Tag)
        {
            Pmpp = 0;

            // ist_es_Tag true drops the manufacturer loss factor; false applies
            // _andere_Beschattung to every current.
            double NoAndereBeschattungsgradeByteClass4 = ist_es_Tag ? 0 : _andere_Beschattung;

            double[] Spannungen;
            double[] Stromstaerken;

            if (L == 0)
            {
                Spannungen = UvonIKennlinie.xWerte;
                Stromstaerken = UvonIKennlinie.yWerte;

                int laenge_spannungen = Spannungen.Length;

                double[] neueSpannungen = new double[laenge_spannungen];
                double[] neueStromstaerken = new double[laenge_spannungen];

                for (int j = 0; j < laenge_spannungen; j++)
                {
                    double NeuesUC = Spannungen[j];
                    // Unshaded: the voltages are unchanged and the currents are reduced by both
                    // loss factors.
                    double NeuesIC = Stromstaerken[j] * (1 - NoAndereBeschattungsgradeByteClass4) * (1.0 - Pv_modul_spannungsdifferenz_ueber_einer_diode);
                    Aktualisiere_Pmpp(NeuesUC, NeuesIC);
                    neueSpannungen[j] = NeuesUC;
                    neueStromstaerken[j] = NeuesIC;
                }
                return new LinearInterpolation(neueSpannungen, neueStromstaerken);
            }
            else if ((L == -1) || (L == anzahl_der_Verschaltungsorientierung))
            {
                // Fully shaded: the diffuse curve, after its voltage scaling, with the same two
                // current factors.
                Spannungen = UvonIKennlinieDiffus.xWerte;
                Stromstaerken = UvonIKennlinieDiffus.yWerte;

                int laenge_spannungen = Spannungen.Length;

                double[] neueSpannungen = new double[laenge_spannungen];
                double[] neueStromstaerken = new double[laenge_spannungen];

                for (int j = 0; j < laenge_spannungen; j++)
                {
                    double NeuesUC = Spannungen[j];
                    double NeuesIC = Stromstaerken[j] * (1d - NoAndereBeschattungsgradeByteClass4) * (1d - Pv_modul_spannungsdifferenz_ueber_einer_diode);

                    Aktualisiere_Pmpp(NeuesUC, NeuesIC);
                    neueSpannungen[j] = NeuesUC;
                    neueStromstaerken[j] = NeuesIC;
                }
                return new LinearInterpolation(neueSpannungen, neueStromstaerken);
            }
            else
            {
                // Share of unshaded rows. With n = 3 and L = 1 this is 2/3 for the direct curve
                // and 1/3 for the diffuse one.
                double AbschattungsgradIVollreihen1 = ((double)(anzahl_der_Verschaltungsorientierung - L) / (1d * anzahl_der_Verschaltungsorientierung));
                double AbschattungsgradIIVollreihen2 = (1d - AbschattungsgradIVollreihen1);

                Spannungen = UvonIKennlinie.xWerte;

                // Four extra slots are reserved for the points taken from the middle of the
                // diffuse curve, when it has enough points to give them.
                int mittelpunkte = UvonIKennlinieDiffus.xWerte.Length > 3 ? 4 : 0;
                double[] neueSpannungen = new double[UvonIKennlinie.xWerte.Length + mittelpunkte];
                double[] neueStromstaerken = new double[UvonIKennlinie.xWerte.Length + mittelpunkte];

                // an (durchgezogener) Kennlinieninterpolationsgrenze 1
                for (int j = 0; j < UvonIKennlinie.xWerte.Length; j++)
                {
                    double NeuesUC = Spannungen[j];
                    double NeuesIC1 = UvonIKennlinie.yWerte[j] * AbschattungsgradIVollreihen1;
                    double NeuesIC2 = UvonIKennlinieDiffus.GetY(NeuesUC) * AbschattungsgradIIVollreihen2;

                    // Example: 9 A direct and 3 A diffuse at the same voltage give 9 * 2/3 + 3 *
                    // 1/3 = 7 A. Where the diffuse curve gives no positive current, the shaded
                    // part becomes -WirkungsgradRefWandlerI2I * L instead, here 6 - 1 = 5 A.
                    double NeuesIC = NeuesIC2 > 0 ? NeuesIC2 : (-WirkungsgradRefWandlerI2I * L);
                    double IC = (NeuesIC + NeuesIC1) * (1 - NoAndereBeschattungsgradeByteClass4);
                    Aktualisiere_Pmpp(NeuesUC, IC);

                    neueSpannungen[j] = NeuesUC;
                    neueStromstaerken[j] = IC;
                }

                // und dann eine Zeile weiter einen
                int StaerkeNeueSpannungen = 0;
                if (UvonIKennlinieDiffus.xWerte.Length > 3)
                {
                    // This takes the four diffuse points around its midpoint, from Length/2 - 2 up
                    // to Length/2 + 1, so the diffuse curve needs at least four points.
                    for (int j = ((UvonIKennlinieDiffus.xWerte.Length / 2) - 2); j < ((UvonIKennlinieDiffus.xWerte.Length / 2) + 2); j++)
                    {
                        // With 10 diffuse points, indices 3 to 6 are taken.
                        double NeuesUC = UvonIKennlinieDiffus.xWerte[j];
                        double NeuesIC1 = UvonIKennlinieDiffus.yWerte[j] * AbschattungsgradIIVollreihen2;
                        double NeuesIC2 = UvonIKennlinie.GetY(NeuesUC) * AbschattungsgradIVollreihen1;

                        // Here the direct curve is read at the diffuse voltage for the unshaded
                        // rows, and the fallback uses the unshaded count n - L.
                        double NeuesIC = NeuesIC2 > 0 ? NeuesIC2 : (-WirkungsgradRefWandlerI2I * (anzahl_der_Verschaltungsorientierung - L));
                        double IC = (NeuesIC + NeuesIC1) * (1 - NoAndereBeschattungsgradeByteClass4);
                        Aktualisiere_Pmpp(NeuesUC, IC);

                        // The midpoints fill the four slots after the direct points.
                        neueSpannungen[StaerkeNeueSpannungen + UvonIKennlinie.xWerte.Length] = NeuesUC;
                        neueStromstaerken[StaerkeNeueSpannungen + UvonIKennlinie.xWerte.Length] = IC;

                        StaerkeNeueSpannungen++;
                    }
                }
                LinearInterpolation neueIKennlinie_IC = new LinearInterpolation(neueSpannungen, neueStromstaerken);
                return neueIKennlinie_IC;
            }
        }

        /// <summary>
        /// Returns the degree that is split into rows for the orientation, given the caller's
        /// vertical-then-horizontal argument order: the vertical one for H and the horizontal one
        /// otherwise. It returns 0 if either degree is under 0.001.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double Ermittle_massgeblichen_Abschattungsgrad(double NGAbschattungsgrad2, double NGAbschattungsgrad, Boolean ZellenKonfigQH_Reihenverschaltung)
        {
            if ((NGAbschattungsgrad2 < 0.001d) || (NGAbschattungsgrad < 0.001))
                return 0;

            if (ZellenKonfigQH_Reihenverschaltung == true)
                return NGAbschattungsgrad2;
            else
                return NGAbschattungsgrad;
        }




        [MethodImpl(MethodImplOptions.NoInlining)]
        private LinearInterpolation Beschattungsangepasste_GesamtKennlinieV2(double NGAbschattungsgrad2,
                                                                                double NGAbschattungsgrad,
                                                                                bool ZellenKonfigQH_Reihenverschaltung,
                                                                                LinearInterpolation UvonIKennlinie,
                                                                                LinearInterpolation UvonIKennlinieDiffus,
                                                                                int L, int anzahl_der_Diodenreihen_im_gesamten_Pv_modul,
                                                                                double WirkungsgradRefWandlerI2I,
                                                                                bool ist_es_Tag)
        {
            // This degree sets how far the voltage axis of the shaded rows is compressed in the
            // mixed case.
            double AbschattungsMethodeByteClassA = Ermittle_massgeblichen_Abschattungsgrad(NGAbschattungsgrad2, NGAbschattungsgrad, ZellenKonfigQH_Reihenverschaltung);
            Pmpp = 0;


            double NoAndereBeschattungsgradeByteClass4 = ist_es_Tag ? 0 : _andere_Beschattung;

            if (L == 0)
            {
                List<double> neueSpannungen = new List<double>();
                List<double> neueStromstaerken = new List<double>();
                // Recomputes the same factor as Pv_modul_spannungsdifferenz_ueber_einer_diode from
                // the current shading table instead of using the cached value.
                double NoPv_modull = GibtEsBeschattungsdaten() ? 0 : RefMod.Modul.Ver_Dioden.Value;
                for (int j = 0; j < UvonIKennlinie.xWerte.Length; j++)
                {
                    double NeuesUC = UvonIKennlinie.xWerte[j];
                    double NeuesIC = UvonIKennlinie.yWerte[j] * (1 - NoAndereBeschattungsgradeByteClass4) * (1 - NoPv_modull);

                    Aktualisiere_Pmpp(NeuesUC, NeuesIC);

                    neueSpannungen.Add(NeuesUC);
                    neueStromstaerken.Add(NeuesIC);
                }
                return new LinearInterpolation(neueSpannungen.ToArray(), neueStromstaerken.ToArray());
            }
            else if (L == -1)
            {
                // Only -1 takes the diffuse curve here. L equal to the row count falls through to
                // the mixed case with an unshaded share of 0.
                List<double> neueSpannungen = new List<double>();
                List<double> neueStromstaerken = new List<double>();
                for (int j = 0; j < UvonIKennlinieDiffus.xWerte.Length; j++)
                {
                    double NeuesUC = UvonIKennlinieDiffus.xWerte[j];
                    double NeuesIC = UvonIKennlinieDiffus.yWerte[j] * (1 - NoAndereBeschattungsgradeByteClass4) * (1 - Pv_modul_spannungsdifferenz_ueber_einer_diode);

                    Aktualisiere_Pmpp(NeuesUC, NeuesIC);

                    neueSpannungen.Add(NeuesUC);
                    neueStromstaerken.Add(NeuesIC);
                }
                return new LinearInterpolation(neueSpannungen.ToArray(), neueStromstaerken.ToArray());
            }
            else
            {
                // Unshaded and shaded row shares, as in the one-diode builder.
                double AbschattungsMethodeByteClassC = (anzahl_der_Diodenreihen_im_gesamten_Pv_modul - L) / (1.0 * anzahl_der_Diodenreihen_im_gesamten_Pv_modul);
                double AbschattungsMethodeByteClassD = 1 - AbschattungsMethodeByteClassC;

                double AbschattungsMethodeByteClassG = 0;
                // G compresses the voltage axis by the gap between the last direct and last
                // diffuse voltages, weighted by the relevant degree. Example: 40 V and 32 V with
                // degree 0.5 give G = 1 - 0.2 * 0.5 = 0.9. A last direct voltage of 0 leaves G at
                // 0.
                if ((UvonIKennlinie.xWerte[UvonIKennlinie.xWerte.Length - 1] == 0d) == false)
                {
                    AbschattungsMethodeByteClassG = 1
                                                        - ((UvonIKennlinie.xWerte[UvonIKennlinie.xWerte.Length - 1]
                                                            - UvonIKennlinieDiffus.xWerte[UvonIKennlinieDiffus.xWerte.Length - 1]) / UvonIKennlinie.xWerte[UvonIKennlinie.xWerte.Length - 1]

                                                            ) * AbschattungsMethodeByteClassA;
                }


                List<double> neueSpannungen = new List<double>();
                List<double> neueStromstaerken = new List<double>();
                // an (durchgezogener) Kennlinieninterpolationsgrenze 1
                for (int j = 0; j < UvonIKennlinie.xWerte.Length; j++)
                {
                    double NeuesUC = UvonIKennlinie.xWerte[j];
                    double NeuesIC1 = UvonIKennlinie.yWerte[j] * AbschattungsMethodeByteClassC;
                    // The shaded rows reuse the direct curve stretched by 1/G, so at 27 V with G =
                    // 0.9 it is read at 30 V. With G = 0 the shaded part is 0, so the negative
                    // fallback applies.
                    double NeuesIC2 = AbschattungsMethodeByteClassG != 0 ? UvonIKennlinie.GetY(NeuesUC / AbschattungsMethodeByteClassG) * AbschattungsMethodeByteClassD : 0;

                    // Same negative fallback as the one-diode builder, scaled by the shaded row
                    // count L.
                    double NeuesIC = NeuesIC2 > 0 ? NeuesIC2 : (-WirkungsgradRefWandlerI2I * L);
                    double IC = (NeuesIC + NeuesIC1) * (1 - NoAndereBeschattungsgradeByteClass4);
                    Aktualisiere_Pmpp(NeuesUC, IC);


                    neueSpannungen.Add(NeuesUC);
                    neueStromstaerken.Add(IC);
                }

                LinearInterpolation neueIKennlinie_IC = new LinearInterpolation(neueSpannungen.ToArray(), neueStromstaerken.ToArray());
                return neueIKennlinie_IC;
            }
        }


        /// <summary>
        /// Feeds every point into Pmpp. With fewer than two points it passes (0, 0), which leaves
        /// Pmpp unchanged unless it is negative.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void Aktualisiere_Pmpp_aus_Kennlinie(LinearInterpolation kennlinie)
        {
            if (kennlinie.xWerte.Length < 2)
            {
                Aktualisiere_Pmpp(0, 0);
                return;
            }
            else
            {
                for (int i = 0; i < kennlinie.xWerte.Length; i++)
                {
                    Aktualisiere_Pmpp(kennlinie.xWerte[i], kennlinie.yWerte[i]);
                }
            }
        }

        /// <summary>
        /// Scans from the first point and stops at the first point whose power magnitude falls
        /// below the running maximum, so only the first peak counts. Example: powers 100, 200 and
        /// 150 return 200 without reading further points.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double Berechne_maximale_Leistung(LinearInterpolation kennlinie)
        {
            double maxP = 0;

            if (kennlinie.xWerte.Length < 2) return 0;

            for (int i = 0; i < kennlinie.xWerte.Length; i++)
            {
                double U = kennlinie.xWerte[i];
                double I = kennlinie.yWerte[i];
                if (U * I > maxP)
                    maxP = U * I;
                if (Math.Abs(U * I) < maxP)
                    break;
            }

            return (maxP);
        }


        // merkt sich die groesste Leistung (MPP) der Kennlinie
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void Aktualisiere_Pmpp(double NeuesUC, double IC)
        {
            // Only raises Pmpp. The curve builders reset it to 0 first, so negative products never
            // enter.
            double maXX = NeuesUC * IC;

            if (maXX > Pmpp)
                Pmpp = maXX;
        }

        /// <summary>
        /// Returns the shaded share L / (I + L) of the current at the given voltage, where L is the
        /// shaded row count.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal double Berechne_Verlustanteil(double Spannung, bool mitLeistungsoptimierer, double Leistungsfaktor, double NGMittlereGlobaleBestrahlungA, double NGUmgebungsTemperaturC)
        {
            // Without a usable time series the module's flat Ver_Dioden value is the loss.
            if (ZeitReihe.Value.Length < 2)
                return RefMod.Modul.Ver_Dioden.Value;

            if (Ergebnis_ist_mit_Abschattung_groesser0(NGMittlereGlobaleBestrahlungA, NGUmgebungsTemperaturC) == false)
                return 0;

            // With an optimizer, the voltage is replaced by that of the first point on the saved
            // curve whose power lies within 0.001 of Pmpp times Leistungsfaktor; without a match
            // the given voltage stays. CalculateLeistungsoptimiererKennlinie must have run to fill
            // that curve.
            if (mitLeistungsoptimierer)
            {
                for (int i = 0; i < UvonIKennlinieVerdecktDurchLeistungsoptimierer.xWerte.Length; i++)
                {
                    double pruef_Modul_Leistung_verdeckt_durch_Leistungsoptimierer = UvonIKennlinieVerdecktDurchLeistungsoptimierer.xWerte[i] * UvonIKennlinieVerdecktDurchLeistungsoptimierer.yWerte[i];
                    if (Math.Abs(pruef_Modul_Leistung_verdeckt_durch_Leistungsoptimierer - Pmpp * Leistungsfaktor) < 0.001)
                    {
                        Spannung = UvonIKennlinieVerdecktDurchLeistungsoptimierer.xWerte[i];
                        break;
                    }
                }
            }

            if (UvonIKennlinieDiffus != null)
            {
                // Voltages below the last diffuse voltage count as free of loss.
                if (Spannung < UvonIKennlinieDiffus.xWerte[UvonIKennlinieDiffus.xWerte.Length - 1])
                {
                    return 0;
                }
            }

            // Berechne die Abschattungswerte
            double AbschattungenValue = Berechnung_NeueAbschattungsKurveAnWelcherDatenzeile(NGMittlereGlobaleBestrahlungA, NGUmgebungsTemperaturC) * GrundGeneratorAusgabewertFaktor;

            double I = mitLeistungsoptimierer ? UvonIKennlinieVerdecktDurchLeistungsoptimierer.GetY(Spannung) : UvonIKennlinie.GetY(Spannung);
            if (I < 0.001)
            {
                return 0;
            }

            // Example: 2 shaded rows and 6 A give 2 / (6 + 2) = 0.25.
            double strompfad = (I + AbschattungenValue);
            return AbschattungenValue / strompfad;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        internal double Gib_Spannungsdifferenz_ueber_Diode()
        {
            // Same rule as at initialization, checked against the current shading table.
            if (GibtEsBeschattungsdaten() == false)
            {
                return RefMod.Modul.Ver_Dioden.Value;
            }
            else
                return 0;
        }
        #region GibtEsBeschattungsdaten

        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool GibtEsBeschattungsdaten()
        {
            // A single row, or none, counts as no shading data.
            return AbschattungsgradHorizontal.Value.Length > 1;
        }
        #endregion

        /// <summary>
        /// Erzeugt die Kennlinie des Leistungsoptimierers als Isoleistungskurve
        /// und merkt sich die bisherige Kennlinie
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void CalculateLeistungsoptimiererKennlinie(double loMaxCurrent, double loMaxVoltage, double PPoptimizerAbregelung)
        {
            // With fewer than two points the saved curve gets the same values and UvonIKennlinie
            // stays as it is.
            if (UvonIKennlinie.xWerte.Length < 2)
            {
                UvonIKennlinieVerdecktDurchLeistungsoptimierer = new LinearInterpolation(UvonIKennlinie.xWerte, UvonIKennlinie.yWerte);
            }
            else
            {
                int anzahlStuetzstellen = 5;
                List<double> stromstaerken = new List<double>();
                List<double> spannungen = new List<double>();
                for (int j = 0; j < anzahlStuetzstellen; j++)
                {
                    // Five voltages at 100, 80, 60, 40 and 20 percent of loMaxVoltage, each with
                    // the current that keeps power at Pmpp * PPoptimizerAbregelung. Example: Pmpp
                    // 300, 60 V and factor 1 give 5, 6.25, 8.33, 12.5 and 25 A.
                    double spannung = loMaxVoltage * (anzahlStuetzstellen - j) / (1d * anzahlStuetzstellen);
                    double strom = Pmpp / spannung * PPoptimizerAbregelung;
                    stromstaerken.Add(strom);
                    spannungen.Add(spannung);
                }
                // A sixth point at loMaxVoltage, with its constant-power current, is added last.
                double stromBeiMaxSpannung = Pmpp / loMaxVoltage * PPoptimizerAbregelung;
                stromstaerken.Add(stromBeiMaxSpannung);
                spannungen.Add(loMaxVoltage);

                // The old curve must be saved before the reassignment. The new curve takes the
                // currents as x values and the voltages as y values, and every point has the same
                // product.
                UvonIKennlinieVerdecktDurchLeistungsoptimierer = new LinearInterpolation(UvonIKennlinie.xWerte, UvonIKennlinie.yWerte);
                UvonIKennlinie = new IsoInterpolation(stromstaerken.ToArray(), spannungen.ToArray());
            }
        }
    }




    /// <summary>
    /// Isoleistungsinterpolation
    /// </summary>
    public class IsoInterpolation: LinearInterpolation
    {
        #region Konstruktoren

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="XWerteIn">x-Werte</param>
        /// <param name="YWerteIn">y-Werte</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IsoInterpolation(double[] XWerteIn, double[] YWerteIn) : base(XWerteIn, YWerteIn)
        {
        }
        #endregion

        #region Public API        

        /// <summary>
        /// Gibt zu einem gegebenen x-Wert den y-Wert zurück.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override double GetY(double x)
        {
            // All lookups go through the power interpolation, so code that calls GetY through a
            // LinearInterpolation reference gets this behavior.
            return GetIsoY(x);
        }
        #endregion

        /// <summary>
        /// Gibt zu einem gegebenen x-Wert den y-Wert 
        /// auf der Isoleistungsinterpolation zurück.
        /// </summary>
        /// <param name="x"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double GetIsoY(double x)
        {
            // 1. Eintritt außerhalb der Interpolation
            if (x == 0)
                return 0;

            //Linkskurve (x,y)
            if (x <= xWerte.First())
            {
                // Left of the first point, that point's power is held: y = x0 * y0 / x.
                return xWerte.First() * yWerte.First() / x;
            }

            // Rechtskurve (x,y)
            if (x >= xWerte.Last())
            {
                // The same constant-power rule applies beyond the last point.
                return xWerte.Last() * yWerte.Last() / x;
            }

            //2. Normaleintritt: Isoleistungskurve bzw. Interpolation inbegriffen
            int i = 0;
            // Finds the segment with xWerte[i] <= x < xWerte[i + 1]. This relies on rising x
            // values, since the bounds checks above compare only with the first and last entries.
            while (x >= xWerte[i + 1]) 
                ++i;
            // The products x * y are the powers at both ends, and these, not y, are interpolated.
            double yleft = xWerte[i] * yWerte[i];
            double yright = xWerte[i + 1] * yWerte[i + 1];

            // Example: points (2, 50) and (4, 30) have powers 100 and 120, so x = 3 gives power
            // 110 and returns 36.67. Equal powers skip the interpolation and return yleft / x, a
            // pure hyperbola.
            if (Math.Abs(yleft - yright) > 1e-6)
            {
                var m =  x - xWerte[i];
                var y = yleft + m*(yright - yleft)/ (xWerte[i+1] - xWerte[i]);
                return y/x;
            }
            // Iso-Leistungs-Interpolation
            else return yleft / x;
        }




    }



}
