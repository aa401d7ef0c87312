/*
 * Models a photovoltaic field made of strings of modules and builds, at each simulation step, the
 * field's current-voltage curve and DC limits from the individual module curves. Initialise must
 * run once the string lists and parameters are filled. It derives flags for a uniform field, equal
 * string lengths, a one-module field and power optimisers, which CalculateKennlinie then uses to
 * choose a path. The fast path computes one module's curve and scales it to strings and field. The
 * general path sums de-duplicated module curves per string and then sums the strings. Both paths
 * overwrite kennlinie, resistanceLine, strang and the DC fields, and they change module curve
 * objects in place.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using System.Runtime.CompilerServices;


namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Sub-component used by PVGenerator; the generator reads the internal curve and DC fields
    /// after each CalculateKennlinie call.
    /// </summary>
    public class PVFeld : SubComponent
    {
        public Parameter<String> Id;

        public Parameter<Double> Rstrang;
        public Parameter<Double> RkabelDC;
        public Parameter<Int32> Straenge;
        public Parameter<String> LeistungsOptimiererInfo;

        /// <summary>
        /// Outer list holds one entry per string, inner list the modules of that string; Initialise
        /// and both curve paths index Strang[0][0], so at least one string with one module is
        /// required.
        /// </summary>
        internal List<List<PVModul>> Strang = new List<List<PVModul>>();

        /// <summary>
        /// DC limits and MPP values of the whole field, rewritten by whichever curve path ran last.
        /// </summary>
        internal double DCMinVoltageForMPP;
        internal double DCMaxVoltageForMPP;
        internal double DCMaxVoltage;
        internal double DCMaxCurrent;
        internal double DCMPPVoltage;
        internal double DCMPPCurrent;
        internal double yMaxPowerVoltageSingle;
        internal double yMaxCurrent;
        /// <summary>Module area and STC power of the whole field, summed by PVGenerator.</summary>
        internal double GesamtFlaeche;
        internal double STCLeistung;

        /// <summary>
        /// Field curve built with voltage values as its x array and current values as its y array;
        /// resistanceLine holds the reverse mapping, current to voltage.
        /// </summary>
        internal LinearInterpolation kennlinie;
        internal LinearInterpolation resistanceLine;
        /// <summary>
        /// One curve per string, built with voltage values as x and current values as y, the same
        /// way as kennlinie.
        /// </summary>
        internal LinearInterpolation[] strang;

        /// <summary>
        /// Elapsed-millisecond counters, one per measured phase of the curve calculation, reset to
        /// zero by Initialise.
        /// </summary>
        private long[] _techOps = new long[8];

        //-------------- PORTS ---------------
        public Port<double> InIFeldTracker;
        public Port<LinearInterpolation> OutKennlinie;
        public Port<double> InPPoptimizerAbregelung;

        //Output
        public Port<double> TotalArea;
        public Port<double> EverlustVerschmutzung;
        public Port<double> STCPower;

        public Port<double> Eideal;
        public Port<double> EidealUnverschattet;
        public Port<double> EverlustTemperatur;
        public Port<double> EverlustDioden;
        public Port<double> EverlustMismatch;
        public Port<double> EgewinnOhmisch;
        public Port<double> EverlustMismatchUser;
        public Port<double> EverlustStringVerkabelung;
        public Port<double> E;
        public Port<double> EverlustDCKabelGesamt;
        public Port<double> EverlustDCKabel;
        public Port<double> OutUOC;
        public Port<double> OutUMPP;

        /// <summary>
        /// Flags set by Initialise that select the fast path in CalculateKennlinie and how
        /// optimiser limits are applied.
        /// </summary>
        private bool singleRefMod;
        private bool identStrings;
        public bool hasLeistungsoptimierer;
        public bool isMicroInverter;
        /// <summary>
        /// Filled by splitLeistungsOptiInfo from the first and second fields of the optimiser text;
        /// both stay 0 when no optimiser text is given.
        /// </summary>
        private double LeistungsOptiMaxPowerPerString;
        private double LeistungsOptiMaxCurrentPerString;


        //-------------- CONSTRUCTOR ---------------	
        [MethodImpl(MethodImplOptions.NoInlining)]
        public PVFeld(Component parent, String name)
            : base(parent, name)
        {
            // Registers PVGenerator as the component type that uses this sub-component.
            base.TypesOfComponentThatUseThisClass.Add(typeof(PVGenerator));

            // Input ports are classified Dynamic and are read within the step; all other ports are
            // Static result ports whose names are built from this component's name.
            this.InPPoptimizerAbregelung = new Port<double>(this, name + ".InPPoptimizerAbregelung", parent.Info, CurrentContext.Instance, PortClassification.Dynamic);
            this.InIFeldTracker = new Port<double>(this, name + "part_InIFeldTracker", parent.Info, CurrentContext.Instance, PortClassification.Dynamic);
            this.OutKennlinie = new Port<LinearInterpolation>(this, name + ".OutKennlinie", parent.Info, UnspecificContext.Instance, PortClassification.Static);

            this.EverlustVerschmutzung = new Port<double>(this, name + ".EverlustVerschmutzung", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.TotalArea = new Port<double>(this, name + ".A", parent.Info, AreaContext.Instance, PortClassification.Static);
            this.STCPower = new Port<double>(this, name + ".PMAX_PV_STC", parent.Info, PowerContext.Instance, PortClassification.Static);

            this.Eideal = new Port<double>(this, name + ".E_ideal", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EidealUnverschattet = new Port<double>(this, name + ".E_ideal_unverschattet", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustTemperatur = new Port<double>(this, name + ".E_temperatur", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustMismatch = new Port<double>(this, name + ".E_mismatch", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EgewinnOhmisch = new Port<double>(this, name + ".E_ohmisch", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustMismatchUser = new Port<double>(this, name + ".E_mismatch_user", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustDioden = new Port<double>(this, name + ".E_dioden", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustStringVerkabelung = new Port<double>(this, name + ".E_verluste_stringverkabelung", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustDCKabelGesamt = new Port<double>(this, name + ".E_K_STR", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.EverlustDCKabel = new Port<double>(this, name + ".E_verluste_DC_Kabelnetz", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.E = new Port<double>(this, name + ".E_PV", parent.Info, EnergyContext.Instance, PortClassification.Static);
            this.OutUOC = new Port<double>(this, name + ".UOC", parent.Info, VoltageContext.Instance, PortClassification.Static);
            this.OutUMPP = new Port<double>(this, name + ".UMPP", parent.Info, VoltageContext.Instance, PortClassification.Static);

            // Parameters are registered under display names that differ from the field names, for
            // example "Strings" for Straenge.
            this.Id = new Parameter<string>(this, "ID", IndikatorString.Instance);
            this.Rstrang = new Parameter<double>(this, "Rstrang", Resistance.Instance);
            this.RkabelDC = new Parameter<double>(this, "R_kabelDC", Resistance.Instance);
            this.Straenge = new Parameter<int>(this, "Strings", NumberOf.Instance);
            this.LeistungsOptimiererInfo = new Parameter<string>(this, "Leistungsoptimierer Info", IndikatorString.Instance);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Initialise()
        {
            // Every check indexes Strang[0][0], and checkNumberOfModulesIsEqual indexes Strang up
            // to Straenge.Value - 1, so the string lists must be filled before this call.
            singleRefMod = checkEachCellSameType();
            identStrings = checkNumberOfModulesIsEqual();
            isMicroInverter = checkIsMicroInverter();
            splitLeistungsOptiInfo();

            // Resets the timing counters so they measure only the run that follows this call.
            for (int i = 0; i < _techOps.Length; i++)
                this._techOps[i] = 0;
        }
        /// <summary>
        /// Liest die Informationen zum Leistungsoptimierer aus
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void splitLeistungsOptiInfo()
        {
            // A null or empty parameter value means no power optimiser, and the optimiser fields
            // then keep their previous values.
            hasLeistungsoptimierer = LeistungsOptimiererInfo.Value != null && !LeistungsOptimiererInfo.Value.Equals("");

            if (hasLeistungsoptimierer)
            {
                // The plant builder writes "<Imax>;<U>;" (the tracker's maximum current and the
                // voltage, invariant culture); the comma and the "_W"/"_A" suffixes are read as
                // well. Fewer than two fields throw.
                String[] powerOptiData = LeistungsOptimiererInfo.Value.Split(Convert.ToChar(","), Convert.ToChar(";"));

                // Only the listed suffix is removed before parsing, and parsing uses the invariant
                // culture, so a decimal comma inside a number would be taken as a field separator.
                LeistungsOptiMaxPowerPerString = Double.Parse(powerOptiData[0].Replace("_W", ""), CultureInfo.InvariantCulture);
                LeistungsOptiMaxCurrentPerString = Double.Parse(powerOptiData[1].Replace("_A", ""), CultureInfo.InvariantCulture);
            }
        }

        /// <summary>
        /// Berechnet die Kennlinie des PVFeldes für den aktuellen Zeitschritt, entweder vereinfacht über ein einzelnes Modul
        /// oder über alle Stränge und Module.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void CalculateKennlinie(int step, SimulationInfo info, double IFeldTracker)
        {
            // Counter 6 measures the shading check and counter 7 the single-module curve
            // calculation.
            long t0 = Environment.TickCount;
            bool noSunblocky = checkNotContainSunblockyInIFeldTrackerValue(info);
            _techOps[6] += Environment.TickCount - t0;

            // Fast path: every module uses the same reference module, all strings have equal
            // length, and either no module is shaded in this step or the field is a single module.
            // Otherwise every string is built from its own modules.
            if (singleRefMod && identStrings && (noSunblocky || Strang.Count * Strang[0].Count == 1))
            {
                t0 = Environment.TickCount;
                // Only the first module's curve is computed; calculatePVFieldCurveOneType copies
                // it to every other module afterwards.
                Strang[0][0].pre_berechnung_der_aktuellen_gesamt_erstmal_UI_Kennlinienabschattung(info.SimulationTime, info.StepSize, hasLeistungsoptimierer || isMicroInverter);
                _techOps[7] += Environment.TickCount - t0;

                if (hasLeistungsoptimierer)
                {
                    // Optimiser limits are split evenly: the first value is divided by the number
                    // of strings and the second by the modules per string. Example: 600 over 3
                    // strings gives 200.
                    Strang[0][0].CalculateLeistungsoptimiererKennlinie(LeistungsOptiMaxPowerPerString / (1.0 * Strang.Count), LeistungsOptiMaxCurrentPerString / (1.0 * Strang[0].Count), IFeldTracker);
                }
                calculatePVFieldCurveOneType();
            }
            else
                calculatePVFieldMultiType(info, IFeldTracker);
        }

        #region Filter-Mechanismen für Strangzusammenstellungen

        /// <summary>
        /// Dient der Filterung nach Modulen mit gleichen Kennlinienvalues
        /// Es werden alle Module, die im Strang entahlten sind mit x multipliziert und mit dieser Multiplikation extra in eine neue Liste ergänzt.
        /// x ist die Anzahl der gleichen Module, die im Dictionary unter dem Key "IRefModul" gefunden wird
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<PVModul> multiplyFilteredStrand(List<KeyValuePair<PVModul, int>> uniqueMod)
        {
            // Scales each distinct module's curve voltages and Pmpp by its count, so one module
            // stands in for count identical modules in series; the curve arrays are changed in
            // place, not copied.
            List<PVModul> unfilteredStrand = new List<PVModul>();
            foreach (KeyValuePair<PVModul, int> pair in uniqueMod)
            {
                PVModul pvMod = pair.Key;
                int value = pair.Value;

                // Example: a count of 3 turns a 30 V point into 90 V.
                for (int i = 0; i < pvMod.UvonIKennlinie.yWerte.Length; i++) //Y-Werte x Anzahl
                {
                    pvMod.UvonIKennlinie.yWerte[i] *= value;
                }

                // Pmpp is scaled together with the curve so that divideMultipliedStrand can undo
                // both.
                pvMod.Pmpp = pvMod.Pmpp * value;
                unfilteredStrand.Add(pvMod);
            }
            return unfilteredStrand;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<PVModul> divideMultipliedStrand(List<KeyValuePair<PVModul, int>> uniqueMod)
        {
            // Reverses multiplyFilteredStrand by dividing by the same counts; it must receive the
            // same list, or the module curves stay scaled for later steps.
            List<PVModul> unfilteredStrand = new List<PVModul>();
            foreach (KeyValuePair<PVModul, int> pair in uniqueMod)
            {
                PVModul pvMod = pair.Key;
                int value = pair.Value;

                for (int i = 0; i < pvMod.UvonIKennlinie.yWerte.Length; i++)
                {
                    pvMod.UvonIKennlinie.yWerte[i] /= value;
                }
                pvMod.Pmpp = pvMod.Pmpp / value;
                unfilteredStrand.Add(pvMod);
            }
            return unfilteredStrand;
        }

        /// <summary>
        /// Bestimmt innerhalb eines Strangs (in einer list<PVModul>) alle Module mit identischer Kennlinie. Die Module sind Values (unten) zugeordnet, die die Kennlinienzahl des Herstellers (RefModul) darstellen
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<KeyValuePair<PVModul, int>> getUniqueModul(List<PVModul> moduleImStrang, SimulationInfo info, int divisionValue, double IFeldTracker)
        {

            // Groups the modules of one string by reference module and by the pair of shading
            // curve row and diffuse shading value; each entry keeps the first module of its group
            // and a count of how many modules matched.
            Dictionary<KeyValuePair<IRefModul, double[]>, KeyValuePair<PVModul, int>> unfilteredStrand = new Dictionary<KeyValuePair<IRefModul, double[]>, KeyValuePair<PVModul, int>>();

            foreach (PVModul pvMod in moduleImStrang)
            {
                // The row index of the shading curve for this time step is part of the key, so
                // modules with the same type but different shading are kept apart.
                int incline = pvMod.Berechnung_NeueAbschattungsKurveAnWelcherDatenzeile(info.SimulationTime, info.StepSize);
                double diffuseShading = pvMod.AbschattungDiffus.Value;
                KeyValuePair<IRefModul, double[]> key = new KeyValuePair<IRefModul, double[]>(pvMod.RefMod, new double[] { incline, diffuseShading });

                // A module that matches an existing key takes over that module's Pmpp, shading
                // ratio and curve objects and is not recalculated; the group's count is increased
                // by one.
                if (unfilteredStrand.ContainsKey(key))  //teste ob das Key (vereinigt von IRefModul und abschattung) im dictionary für identische module enthalten ist
                {
                    PVModul mod = unfilteredStrand[key].Key;
                    int value = unfilteredStrand[key].Value;

                    // These are reference assignments, so the grouped modules share one curve
                    // object from here on.
                    pvMod.Pmpp = mod.Pmpp;
                    pvMod.RatioGlobalAbschattung = mod.RatioGlobalAbschattung;
                    pvMod.UvonIKennlinie = mod.UvonIKennlinie;
                    pvMod.UvonIKennlinieVerdecktDurchLeistungsoptimierer = mod.UvonIKennlinieVerdecktDurchLeistungsoptimierer;
                    unfilteredStrand[key] = new KeyValuePair<PVModul, int>(mod, value + 1);
                }
                else
                {
                    // The first module of each group has its own shaded curve computed for this
                    // step.
                    pvMod.pre_berechnung_der_aktuellen_gesamt_erstmal_UI_Kennlinienabschattung(info.SimulationTime, info.StepSize, hasLeistungsoptimierer || isMicroInverter);

                    if (hasLeistungsoptimierer)
                    {
                        // divisionValue is the number of strings and moduleImStrang.Count the
                        // length of this string, so each module gets its share of the optimiser
                        // limits.
                        pvMod.CalculateLeistungsoptimiererKennlinie(LeistungsOptiMaxPowerPerString / (1.0 * divisionValue), LeistungsOptiMaxCurrentPerString / (1.0 * moduleImStrang.Count), IFeldTracker);
                    }
                    unfilteredStrand.Add(key, new KeyValuePair<PVModul, int>(pvMod, 1));
                }
            }
            // One entry per group in dictionary enumeration order; each entry holds the
            // representative module and its count.
            List<KeyValuePair<PVModul, int>> uniqueMod = new List<KeyValuePair<PVModul, int>>();

            foreach (KeyValuePair<KeyValuePair<IRefModul, double[]>, KeyValuePair<PVModul, int>> pair2 in unfilteredStrand)
            {
                //Unique String Liste (unter Quantifizierungsmerkmal)
                uniqueMod.Add(pair2.Value);
            }
            return uniqueMod;
        }
        #endregion

        #region Kennlinie (abhängig von Angabe, ob eine einheitliche Modulverschaltung im gesamten Feld vorliegt)
        /// <summary>
        /// Erstellt die Kennlinien des PVFeldes für den Fall, dass nur ein RefModul im gesamten PVFeld verbaut wird.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void calculatePVFieldCurveOneType()
        {
            long t0 = Environment.TickCount;

            // Straenge.Value sets the number of string curves; the module data itself comes only
            // from Strang[0][0].
            int strings = Straenge.Value;
            strang = new LinearInterpolation[strings];
            double rstrang = Rstrang.Value;
            double rkabel = RkabelDC.Value;
            int modulesPerString = Strang[0].Count;
            // Every curve point below is one sample point of the first module's curve.
            int xWertCount = Strang[0][0].UvonIKennlinie.xWerte.Length;

            double[][] xValues = new double[strings][];
            double[][] yValues = new double[strings][];

            double[] xWerte = new double[xWertCount];
            double[] yWerte = new double[xWertCount];

            //---------------------------------------------------
            xValues[0] = new double[xWertCount];
            yValues[0] = new double[xWertCount];
            // Example with 3 strings of 10 modules, Rstrang 0.5 and R_kabelDC 0.1: a module point
            // of 8 A and 30 V gives a string voltage of 300 - 4 = 296 V, a field current of 24 A
            // and a field voltage of 296 - 2.4 = 293.6 V.
            for (int i = 0; i < xWertCount; i++)
            {
                //korrekte Skalierung der X,Y's der jeweligen Stränge mit Modulen

                double currentXPos = Strang[0][0].UvonIKennlinie.xWerte[i];

                double strangCurrent = currentXPos;
                // Despite its name this holds the field current: strings in parallel add their
                // currents.
                double strangVoltage = strangCurrent * strings;
                double moduleVoltage = Strang[0][0].UvonIKennlinie.yWerte[i];
                // Despite its name this holds the string voltage: module voltages in series, minus
                // the drop across the string resistance.
                double strangPower = moduleVoltage * modulesPerString - strangCurrent * rstrang;

                xValues[0][i] = strangCurrent;
                yValues[0][i] = strangPower;

                xWerte[i] = strangVoltage;
                // Field voltage after the drop across the DC cable resistance, which carries the
                // whole field current.
                yWerte[i] = strangPower - strangVoltage * rkabel;
            }

            // Interpolationsalgorithmus eines Loops auf alle Stränge anwenden
            for (int counter = 0; counter < strings; counter++)
            {
                // Every string gets its own interpolation object built from the same arrays; with
                // an optimiser, IsoInterpolation is used in place of LinearInterpolation.
                strang[counter] = hasLeistungsoptimierer ? new IsoInterpolation(yValues[0], xValues[0]) : new LinearInterpolation(yValues[0], xValues[0]);
            }
            kennlinie = hasLeistungsoptimierer ? new IsoInterpolation(yWerte, xWerte) : new LinearInterpolation(yWerte, xWerte);
            // Built from the same arrays in swapped order, so it maps field current to field
            // voltage.
            resistanceLine = hasLeistungsoptimierer ? new IsoInterpolation(xWerte, yWerte) : new LinearInterpolation(xWerte, yWerte);
            _techOps[0] += Environment.TickCount - t0;

            t0 = Environment.TickCount;

            // MPP values are taken from the reference module's datasheet Impp and Umpp, not from
            // the shaded curve, and use the same resistive drops as the curve points.
            DCMPPCurrent = Strang[0][0].RefMod.Modul.Impp * strings;
            DCMPPVoltage = Strang[0][0].RefMod.Modul.Umpp * modulesPerString - Strang[0][0].RefMod.Modul.Impp * rstrang - DCMPPCurrent * rkabel;
            // Maximum voltage and current are read as the first stored y entry of each curve.
            DCMaxVoltage = resistanceLine.yWerte[0];
            DCMaxCurrent = kennlinie.yWerte[0];

            // Copies the computed curve objects, Pmpp and shading ratio from the first module to
            // every module, so all modules then share the same curve objects.
            foreach (List<PVModul> list in Strang)
                foreach (PVModul pvMod in list)
                {
                    pvMod.UvonIKennlinie = Strang[0][0].UvonIKennlinie;
                    pvMod.UvonIKennlinieVerdecktDurchLeistungsoptimierer = Strang[0][0].UvonIKennlinieVerdecktDurchLeistungsoptimierer;
                    pvMod.Pmpp = Strang[0][0].Pmpp;
                    pvMod.RatioGlobalAbschattung = Strang[0][0].RatioGlobalAbschattung;
                }

            _techOps[1] += Environment.TickCount - t0;
        }

        /// <summary>
        /// Erstellung der Kennlinie für den Fall, dass mehrere RefModule im gesamten PVFeld verwendet werden
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void calculatePVFieldMultiType(SimulationInfo info, double IFeldTracker)
        {
            long t0 = Environment.TickCount;

            // Collects one curve per string, then sums the strings into the field curve; counters
            // 2 to 5 time the phases.
            List<LinearInterpolation> linearInterpolationList = new List<LinearInterpolation>();

            foreach (List<PVModul> moduleImStrang in Strang)
            {
                t0 = Environment.TickCount;
                List<double> filterxWerte = new List<double>();
                List<double> filteryWerte = new List<double>();

                // Curves of the grouped modules are computed here, and each group's curve is then
                // scaled by its count, so summing the list gives the series voltage of the string.
                List<KeyValuePair<PVModul, int>> uniqueMod = getUniqueModul(moduleImStrang, info, Strang.Count, IFeldTracker);
                List<PVModul> filtertStrang = multiplyFilteredStrand(uniqueMod);

                _techOps[2] += Environment.TickCount - t0;

                t0 = Environment.TickCount;

                // With more than four entries, only those at indexes 1, 4, 7 and so on supply
                // sample currents, which limits the number of points; every entry still adds to
                // each sum. Example: six entries sample from indexes 1 and 4.
                bool overload = filtertStrang.Count > 4;
                foreach (PVModul tempPVModul in filtertStrang)
                {
                    if (overload && filtertStrang.IndexOf(tempPVModul) % 3 != 1) continue;
                    for (int i = 0; i < tempPVModul.UvonIKennlinie.xWerte.Length; i++)
                    {
                        double xValue = tempPVModul.UvonIKennlinie.xWerte[i];
                        double yValue = 0;
                        foreach (PVModul temp_tempPVModul in filtertStrang)
                        {
                            // Series connection: at a given current the voltages of all entries
                            // add up.
                            yValue += temp_tempPVModul.UvonIKennlinie.GetY(xValue);
                        }
                        double correctionFactor = 1;
                        // With optimizers, points whose summed string voltage exceeds 1.2 times
                        // the optimizer voltage are dropped (LeistungsOptiMaxCurrentPerString holds
                        // the second value of the optimizer data, the voltage U). Example: 400 V
                        // drops points above 480 V. correctionFactor stays 1 here.
                        if (hasLeistungsoptimierer && yValue > 1.2 * LeistungsOptiMaxCurrentPerString)
                        {
                            continue;
                        }

                        filterxWerte.Add(xValue * correctionFactor);
                        // Subtracts the drop across the string resistance, as in the fast path.
                        filteryWerte.Add(yValue - xValue * correctionFactor * Rstrang.Value);
                    }
                }
                _techOps[3] += Environment.TickCount - t0;

                t0 = Environment.TickCount;

                double[] filterxWerteArray = filterxWerte.ToArray();
                double[] filteryWerteArray = filteryWerte.ToArray();

                // String curve is built with voltages as x and currents as y; points come in group
                // order, not sorted.
                linearInterpolationList.Add(hasLeistungsoptimierer ? new IsoInterpolation(filteryWerteArray, filterxWerteArray) : new LinearInterpolation(filteryWerteArray, filterxWerteArray));

                //Wertrückverfolgung zum Ausgangszustand
                divideMultipliedStrand(uniqueMod);

                _techOps[4] += Environment.TickCount - t0;
            }
            // umwandeln der Strompices zum Strang
            strang = linearInterpolationList.ToArray();

            t0 = Environment.TickCount;
            List<double> xWertePV = new List<double>();
            List<double> yWertePV = new List<double>();
            double emax = 0;
            // The same thinning rule as above, applied to strings instead of module groups.
            bool overload2 = linearInterpolationList.Count > 4;
            double strangKabelR = RkabelDC.Value;

            // Creation of PVFeld 
            foreach (LinearInterpolation refStrang in linearInterpolationList)
            {
                if (overload2 && linearInterpolationList.IndexOf(refStrang) % 3 != 1) continue;
                for (int i = 0; i < refStrang.xWerte.Length; i++)
                {
                    // Here xValue is a string voltage, and GetY returns each string's current at
                    // that voltage.
                    double xValue = refStrang.xWerte[i];
                    double yValue = 0;
                    foreach (LinearInterpolation tempStrang in linearInterpolationList)
                    {
                        // Parallel connection: at a given voltage the currents of all strings add
                        // up.
                        yValue += tempStrang.GetY(xValue);
                    }
                    // Stores the field current and the voltage after the DC cable drop, in the
                    // same layout as the fast path.
                    xWertePV.Add(yValue);
                    yWertePV.Add(xValue - yValue * strangKabelR);
                    // Tracks the point with the largest product of voltage and summed current,
                    // measured before the cable drop. If no product exceeds 0, the DC MPP fields
                    // keep their earlier values.
                    if (emax < xValue * yValue)
                    {
                        DCMPPVoltage = xValue;
                        DCMPPCurrent = yValue;
                        emax = DCMPPVoltage * DCMPPCurrent;
                    }
                }
            }

            double[] xWertePVArray = xWertePV.ToArray();
            double[] yWertePVArray = yWertePV.ToArray();

            kennlinie = hasLeistungsoptimierer ? new IsoInterpolation(yWertePVArray, xWertePVArray) : new LinearInterpolation(yWertePVArray, xWertePVArray);
            // Without an optimiser the reverse curve is built by swapping the arrays held by
            // kennlinie, so it maps current to voltage.
            resistanceLine = hasLeistungsoptimierer ? new IsoInterpolation(xWertePVArray, yWertePVArray) : new LinearInterpolation(kennlinie.yWerte, kennlinie.xWerte);

            // The limits are read from the first stored entries, as in the fast path.
            DCMaxVoltage = resistanceLine.yWerte[0];
            DCMaxCurrent = kennlinie.yWerte[0];

            _techOps[5] += Environment.TickCount - t0;
        }
        #endregion

        #region Check-Funktionen
        /// <summary>
        /// Prüft, ob die Anzahl der Module die gleiche in jedem String ist
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool checkNumberOfModulesIsEqual()
        {
            int strings = Straenge.Value;
            // Compares each string length with the first one; returns false at the first string
            // that differs.
            int firstStringModules = Strang[0].Count;
            // Loops over Straenge.Value strings, so Strang must have at least that many entries.
            for (int count = 0; count < strings; count++)
            {
                if (!Strang[count].Count.Equals(firstStringModules))
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Prüft, ob es sich um einen Mikrowechselrichter ohne Strombegrenzung handelt
        /// Überprüfung, ob jedes Modul einzeln verschaltet ist
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool checkIsMicroInverter()
        {
            // True when the field is one string of one module, or when the product is zero; longer
            // strings or several strings give false.
            return Straenge.Value * Strang[0].Count > 1 ? false : true;
        }

        /// <summary>
        /// Ueberprueft ob alle Module das gleiche Refmodul haben
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool checkEachCellSameType()
        {
            // Compares every module's reference module with the first module's using Equals;
            // returns false at the first mismatch.
            IRefModul mod = Strang[0][0].RefMod;
            foreach (List<PVModul> list in Strang)
            {
                foreach (PVModul pVMod in list)
                {
                    if (!pVMod.RefMod.Equals(mod))
                    {
                        return false;
                    }

                }
            }
            return true;
        }

        /// <summary>
        /// Prüft alle Module des Feldes auf Ergebnis_ist_mit_Abschattung_groesser0; liefert false, sobald ein Modul zutrifft
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool checkNotContainSunblockyInIFeldTrackerValue(SimulationInfo info)
        {
            // Checks every module for this time step and stops at the first one that reports a
            // value greater than 0, so one shaded module forces the general path unless the field
            // has only one module.
            foreach (List<PVModul> list in Strang)
            {
                foreach (PVModul pVMod in list)
                {
                    if (pVMod.Ergebnis_ist_mit_Abschattung_groesser0(info.SimulationTime, info.StepSize))
                        return false;
                }
            }
            return true;
        }
        #endregion
    }
}
