/*
 * Simulates a photovoltaic generator made of reference modules, module strings and fields, and
 * turns their inputs into field energies, loss breakdowns and total energy and power outputs.
 * Initialise sorts the subcomponents into reference modules and fields, hangs each module into its
 * field's string list by Id, and sums area and STC power per field. Each time step runs in two
 * phases driven by the loop counter. Phase 0 waits for weather and module inputs, updates and
 * simulates the reference modules and builds the field characteristics. Phase 1 waits for each
 * field's tracker current, then derives field power and losses and returns Pause.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.SimulationElectricalSystems
{
    ///<summary>
    /// Component.
    ///</summary>
    public class PVGenerator : QuareTix.Simulation.Component
    {
        #region members
        /// <summary>
        /// Fields found among the subcomponents in Initialise, in subcomponent order; both phases
        /// walk this list.
        /// </summary>
        private List<PVFeld> m_LFelder = new List<PVFeld>();
        /// <summary>
        /// Reference modules of the four accepted types, collected in Initialise by exact type
        /// match.
        /// </summary>
        private List<IRefModul> m_LMods = new List<IRefModul>();
        private double m_temperaturAtDach;
        /// <summary>
        /// Sum of field powers in watts, cleared at the end of phase 0 and added to per field in
        /// phase 1; E and P are set from it.
        /// </summary>
        private double einstrVDE;
        /// <summary>
        /// Wind speed is only read when a Sandia module is present; otherwise it keeps its previous
        /// value, starting at 0, and is still passed to the module temperature model.
        /// </summary>
        private double m_windspeed;
        private double m_hoehenWinkelSonne;
        private double m_azimutSonne;
        /// <summary>
        /// Voltage resolution passed to CalculateKennlinie each time a field characteristic is built.
        /// </summary>
        private int m_Voltageprecision = 20;
        /// <summary>
        /// Millisecond timers from TickCount: index 0 for the input checks, 1 for the module
        /// updates and 2 for the field characteristics of phase 0.
        /// </summary>
        private double[] m_Zeiten = new double[4];
        /// <summary>
        /// True when any reference module has irradiance after soiling in this step. Phase 1
        /// reads it again, so the value must survive between the two calls.
        /// </summary>
        private Boolean einstrahlungsegalzero = false;
        #endregion
        #region ports
        /// <summary>
        /// Ambient temperature, awaited in every phase 0 and used as module temperature when a
        /// module does not compute its own.
        /// </summary>
        public Port<double> InTumgebung;

        /// <summary>
        /// Read only while a Sandia reference module exists, together with the two sun angle ports.
        /// </summary>
        public Port<double> VWind;

        public Port<double> hoehenWinkelSonneIn;

        public Port<double> azimutSonneIn;

        /// <summary>
        /// Total energy of the step, power times StepSize.
        /// </summary>
        public SumPort E;
        /// <summary>
        /// Total field power of the step, the same sum as E before it is multiplied by StepSize.
        /// </summary>
        public AveragePort P;
        #endregion
        #region methods
        ///<summary>
        /// Initializes a new instance of this component.
        ///</summary>
        public PVGenerator(System.String name, SimulationInfo info)
            : base(name, info)
        {
            //ports

            InTumgebung = new Port<double>(this, "InTumgebung", info, TemperatureContext.Instance, PortClassification.Input);

            VWind = new Port<double>(this, "VWind", info, WindspeedContext.Instance, PortClassification.Input);

            hoehenWinkelSonneIn = new Port<double>(this, "hoehenWinkelSonneIn", base.Info, AngleContext.Instance, PortClassification.Input);

            azimutSonneIn = new Port<double>(this, "azimutSonneIn", base.Info, AngleContext.Instance, PortClassification.Input);

            E = new SumPort(this, "E", info, EnergyContext.Instance, PortClassification.Output);
            P = new AveragePort(this, "P", info, PowerContext.Instance, PortClassification.Output);
        }

        ///<summary>
        /// Simulates a single time step for this component.
        ///</summary>
        protected override QuareTix.Simulation.SimulationStatus SimulateTimeStep(ref System.Nullable<double> requestedStepSize, ref System.Nullable<double> requestedNextStepSize)
        {
            // Returning Waiting before loop advances means the step is retried once the missing
            // inputs arrive.
            SimulationStatus status = SimulationStatus.Waiting;

            int zeit;
            switch (loop)
            {
                case 0:

                    // Phase 0 first waits for the ambient temperature and for the global and
                    // diffuse irradiance of every reference module.
                    zeit = System.Environment.TickCount;
                    if (!InTumgebung.NewValueAvailable) return status;

                    //Werte von Komponenten auswerten
                    if (m_LMods.Any(a => !a.Modul.G.NewValueAvailable)) return status;
                    if (m_LMods.Any(a => !a.Modul.einstrahlungDiffusIn.NewValueAvailable)) return status;

                    // Once any module is a Sandia module, wind, sun angles and the tilt, azimuth
                    // and direct irradiance ports of every module are awaited; the same three
                    // shared inputs are then read once per Sandia module.
                    if (m_LMods.Any(a => a.GetType() == typeof(RefPVModulSandia)))
                    {
                        foreach (IRefModul a in m_LMods)
                        {
                            if (a.Type == typeof(RefPVModulSandia).Name)
                            {
                                if (!VWind.NewValueAvailable) return status;
                                if (!hoehenWinkelSonneIn.NewValueAvailable) return status;
                                if (!azimutSonneIn.NewValueAvailable) return status;
                                if (m_LMods.Any(aa => !aa.Modul.aufstellWinkelModulIn.NewValueAvailable)) return status;
                                if (m_LMods.Any(aa => !aa.Modul.azimutModulIn.NewValueAvailable)) return status;
                                if (m_LMods.Any(aa => !aa.Modul.einstrahlungDirektIn.NewValueAvailable)) return status;

                                m_windspeed = VWind.NewValue;
                                m_hoehenWinkelSonne = hoehenWinkelSonneIn.NewValue;
                                m_azimutSonne = azimutSonneIn.NewValue;
                            }
                        }

                    }


                    // Time is added only when the step gets past all input checks, because an
                    // early return skips this line.
                    m_Zeiten[0] = m_Zeiten[0] + (System.Environment.TickCount - zeit);

                    zeit = System.Environment.TickCount;
                    // The month is taken at the middle of the step and lowered by one before it is
                    // passed to Verschmutzung. For example, a 3600 s step looks up the month 1800
                    // s after SimulationTime.
                    int monat = info.MonthOfYear(info.SimulationTime + (int)(info.StepSize / 2d)) - 1;

                    //INPUT VALUES
                    m_temperaturAtDach = InTumgebung.NewValue;   //umgebungstemperatur

                    // The flag holds when any module has irradiance after soiling (the product
                    // below is the value the loop leaves in Einstrahlung). An empty module list
                    // leaves it false, and every field then reports zero.
                    einstrahlungsegalzero = m_LMods.Any(a => a.Modul.G.NewValue * (1 - a.Modul.Verschmutzung(monat)) > 0);
                    foreach (IRefModul a in m_LMods)
                    {
                        if (a.Type == typeof(RefPVModulSandia).Name)
                        {
                            // Sandia modules also receive direct irradiance and the sun and module
                            // angles before their diffuse value is set again on the next shared
                            // line.
                            a.Modul.GlobalInPlaneIrradiation = a.Modul.einstrahlungDirektIn.NewValue;
                            a.Modul.DiffusEinstrahlung = a.Modul.einstrahlungDiffusIn.NewValue;
                            a.Modul.ToModul = m_hoehenWinkelSonne;
                            a.Modul.SolarAzimuth = m_azimutSonne;
                            a.Modul.TiltAngle = a.Modul.aufstellWinkelModulIn.NewValue;
                            a.Modul.ModuleAzimuth = a.Modul.azimutModulIn.NewValue;
                        }
                        a.Modul.DiffusEinstrahlung = a.Modul.einstrahlungDiffusIn.NewValue;
                        a.Modul.Einstrahlung = a.Modul.G.NewValue;

                        // The temperature uses irradiance before soiling, because the soiling
                        // factor is only applied two lines down. When computed, it starts from the
                        // previous module temperature, so that value carries over between steps.
                        if (a.Modul.CalculateTemperature.Value) a.Modul.mTmodul.Value = a.Modul.modulThermie.ComputeTModul(a.Modul.Einstrahlung, m_temperaturAtDach, a.Modul.mTmodul.Value, m_windspeed);
                        else a.Modul.mTmodul.Value = m_temperaturAtDach;
                        a.Modul.Tmod.NewValue = a.Modul.mTmodul.Value;
                        // Soiling scales both irradiances. For example, 800 W/m² with a soiling of
                        // 0.05 leaves 760 W/m².
                        a.Modul.Einstrahlung *= (1 - a.Modul.Verschmutzung(monat));
                        a.Modul.DiffusEinstrahlung *= (1 - a.Modul.Verschmutzung(monat));


                        if (einstrahlungsegalzero)
                        {
                            // Every module is simulated when any module has irradiance, a dark one
                            // to its zero curve; otherwise each keeps the state from its last
                            // simulated step.
                            Boolean modulZustand = PruefeModulZustand(a);
                            a.Simulate(modulZustand);
                        }
                        // U0 and relative efficiency are published for every module, even in steps
                        // where no module was simulated.
                        a.Modul.OutU0.NewValue = a.Modul.U0;
                        a.Modul.OutEtaTL.NewValue = a.Modul.BerechneRelativeEta();




                    }
                    m_Zeiten[1] = m_Zeiten[1] + (System.Environment.TickCount - zeit);


                    zeit = System.Environment.TickCount;
                    #region BerechneFelder
                    // With irradiance, each field's characteristic is built with a factor of 1;
                    // phase 1 may rebuild it with a curtailment factor.
                    if (einstrahlungsegalzero)
                        foreach (PVFeld i in m_LFelder)
                        {

                            PVFeld pf = i;
                            pf.TotalArea.NewValue = pf.GesamtFlaeche;
                            pf.STCPower.NewValue = pf.STCLeistung;
                            pf.CalculateKennlinie(m_Voltageprecision, info, 1);
                            pf.OutKennlinie.NewValue = pf.kennlinie;
                            pf.OutUOC.NewValue = pf.DCMaxVoltage;
                            pf.OutUMPP.NewValue = pf.DCMPPVoltage;
                            // Computed after soiling was applied to Einstrahlung, which
                            // BerechneVerschmutzungsverlust relies on; StepSize is truncated to
                            // whole seconds here.
                            pf.EverlustVerschmutzung.NewValue = BerechneVerschmutzungsverlust(pf, (int)info.StepSize, monat);  //verschmutzungsverluste
                        }
                    else
                    {
                        foreach (PVFeld i in m_LFelder)
                        {
                            PVFeld pf = i;
                            pf.TotalArea.NewValue = pf.GesamtFlaeche;
                            pf.STCPower.NewValue = pf.STCLeistung;
                            // Dark fields get a one-point characteristic holding zero and zero
                            // voltages, so downstream components still receive values.
                            pf.OutKennlinie.NewValue = new LinearInterpolation(new double[1], new double[1]);
                            pf.OutUOC.NewValue = 0;
                            pf.OutUMPP.NewValue = 0;
                            pf.EverlustVerschmutzung.NewValue = 0;
                        }
                    }
                    #endregion
                    // Cleared here so that phase 1 starts its sum from zero.
                    einstrVDE = 0;
                    // Advancing the loop counter and returning Resume lets the same step run phase
                    // 1 next.
                    loop++;
                    status = SimulationStatus.Resume;
                    m_Zeiten[2] = m_Zeiten[2] + (System.Environment.TickCount - zeit);

                    break;


                case 1:
                    // Phase 1 waits until every field has a tracker current; a field without one
                    // keeps the whole step waiting.
                    status = SimulationStatus.Waiting;

                    //Werte von feldern und modulen auswerten
                    foreach (PVFeld i3 in m_LFelder)
                    {
                        PVFeld j = i3;
                        if (!j.InIFeldTracker.NewValueAvailable) return status;
                    }



                    zeit = System.Environment.TickCount;
                    if (einstrahlungsegalzero)
                    {
                        foreach (PVFeld i in m_LFelder)
                        {
                            PVFeld pf = i;

                            // Only fields with an optimizer and a curtailment factor below 1 get a
                            // rebuilt characteristic before any field's power is evaluated.
                            if (pf.hasLeistungsoptimierer)
                            {
                                if (pf.InPPoptimizerAbregelung != null && pf.InPPoptimizerAbregelung.NewValueAvailable && pf.InPPoptimizerAbregelung.NewValue < 1)
                                {
                                    pf.CalculateKennlinie(m_Voltageprecision, info, pf.InPPoptimizerAbregelung.NewValue);
                                }
                            }
                        }

                        foreach (PVFeld i in m_LFelder)
                        {
                            PVFeld pf = i;

                            bool opt = pf.hasLeistungsoptimierer;

                            int anzahlStrings = pf.Straenge.Value;
                            double verlustStringVerkabelung = 0;
                            double verlustStringVerkabelungMpp = 0;
                            double PmoduleGesamtIdeal = 0;
                            double AbschattungGesamt = 0;
                            double verlustTemperatur = 0;
                            double verlustDioden = 0;
                            double verlustMismatchUser = 0;
                            double[] stromStrang = new double[anzahlStrings];
                            double[] spannungStrang = new double[anzahlStrings];
                            double[] stromStrangMpp = new double[anzahlStrings];
                            double iFeld = pf.InIFeldTracker.NewValue;
                            // resistanceLine maps the field current to the field voltage, and the
                            // power follows from that. For example, 8 A at 400 V gives 3200 W.
                            double uFeld = pf.resistanceLine.GetY(iFeld);
                            double pFeld = uFeld * iFeld;
                            // The string side voltage adds the DC cable drop to the field voltage.
                            // For example, 400 V plus 8 A times 0.5 Ω gives 404 V.
                            double uStrang = uFeld + iFeld * pf.RkabelDC.Value;
                            double pMax = 0;
                            double iMpp = 0;
                            double uMpp = 0;
                            // Scans the voltage points of the characteristic for the largest
                            // product of voltage and current. The strict comparison keeps the
                            // first maximum; if every product is zero, MPP current and voltage
                            // stay 0.
                            foreach (double u in pf.kennlinie.xWerte)
                            {
                                double iKennlinie = pf.kennlinie.GetLinearY(u);
                                if (u * iKennlinie > pMax)
                                {
                                    pMax = u * iKennlinie;
                                    iMpp = iKennlinie;
                                    uMpp = u;
                                }
                            }
                            // The MPP string voltage adds the cable drop at MPP current in the
                            // same way, for the ohmic comparison further down.
                            double uStrangMpp = uMpp + iMpp * pf.RkabelDC.Value;


                            int l = 0;
                            // Loops over Straenge.Value strings; strang and Strang must
                            // each hold at least that many entries.
                            for (int s = 0; s < anzahlStrings; s++)
                            {
                                // Each string's current is read from its own characteristic at the
                                // shared string voltage, and the string resistance gives its
                                // voltage and I²R loss. For example, 5 A through 0.2 Ω loses 5 W.
                                stromStrang[s] = pf.strang[s].GetY(uStrang);

                                spannungStrang[s] = uStrang + stromStrang[s] * pf.Rstrang.Value;

                                verlustStringVerkabelung += stromStrang[s] * stromStrang[s] * pf.Rstrang.Value;

                                stromStrangMpp[s] = pf.strang[s].GetY(uStrangMpp);
                                verlustStringVerkabelungMpp += stromStrangMpp[s] * stromStrangMpp[s] * pf.Rstrang.Value;

                                for (int m = 0; m < pf.Strang[s].Count; m++)
                                {
                                    double abregelung = 1;
                                    // Without a curtailment port or a new value, modules are
                                    // evaluated with a factor of 1.
                                    if (pf.InPPoptimizerAbregelung != null && pf.InPPoptimizerAbregelung.NewValueAvailable)
                                    {
                                        abregelung = pf.InPPoptimizerAbregelung.NewValue;
                                    }
                                    double verlustAnteil = pf.Strang[s][m].Berechne_Verlustanteil(stromStrang[s], opt, abregelung, info.SimulationTime, info.StepSize);

                                    // Manufacturer mismatch counts as zero for fields with
                                    // optimizers or micro inverters.
                                    double mismatchHersteller = (opt || pf.isMicroInverter) ? 0 : pf.Strang[s][m].RefMod.Modul.Ver_Herstellerangaben.Value;

                                    double abschattung = pf.Strang[s][m].RatioGlobalAbschattung;

                                    AbschattungGesamt += abschattung;

                                    double pmpp = pf.Strang[s][m].Pmpp;

                                    PmoduleGesamtIdeal += pmpp;

                                    // Rebuilds the power before losses, since pmpp equals
                                    // pOhneVerluste × (1 − verlustAnteil) × (1 −
                                    // mismatchHersteller). For example, 855 W with 0.05 and 0.1
                                    // gives 855 / 0.855 = 1000 W, split into 50 W diode loss and
                                    // 95 W mismatch.
                                    double pOhneVerluste = pmpp / (1 - verlustAnteil - mismatchHersteller * (1 - verlustAnteil));


                                    double pDioden = pOhneVerluste * verlustAnteil;
                                    verlustDioden += pDioden;

                                    double pMismatch = pOhneVerluste * (1 - verlustAnteil) * mismatchHersteller;
                                    verlustMismatchUser += pMismatch;
                                    // EtaTemperaturverlust is a fractional loss. For example, 0.1 on 1000 W
                                    // adds −1000 × (1 − 1/0.9), which is about +111 W.
                                    verlustTemperatur += -pOhneVerluste * (1 - 1 / (1 - pf.Strang[s][m].RefMod.Modul.EtaTemperaturverlust));
                                    l += 1;
                                }
                            }
                            // Cable loss is I²R at the field current, turned into energy with
                            // StepSize like the other field outputs.
                            double pKabelDC = iFeld * iFeld * pf.RkabelDC.Value;
                            pf.EverlustDCKabel.NewValue = pKabelDC * info.StepSize;
                            pf.EverlustStringVerkabelung.NewValue = verlustStringVerkabelung * info.StepSize;
                            // The same cable loss at MPP current, used only for the ohmic gain.
                            double pKabelDCMpp = iMpp * iMpp * pf.RkabelDC.Value;

                            // Holds the mean RatioGlobalAbschattung over the l modules of the
                            // field, a ratio that is not multiplied by StepSize.
                            pf.EidealUnverschattet.NewValue = AbschattungGesamt / (1 * l);
                            pf.Eideal.NewValue = PmoduleGesamtIdeal * info.StepSize;


                            // Adds this field's power to the generator total behind E and P.
                            einstrVDE += pFeld;
                            pf.E.NewValue = pFeld * info.StepSize;
                            pf.EverlustTemperatur.NewValue = verlustTemperatur * info.StepSize;
                            pf.EverlustDioden.NewValue = verlustDioden * info.StepSize;
                            pf.EverlustMismatchUser.NewValue = verlustMismatchUser * info.StepSize;

                            // Ohmic losses at MPP minus those at the operating point. For example,
                            // 30 W at MPP and 20 W in operation give a gain of 10 W.
                            double gewinnOhmisch = pKabelDCMpp + verlustStringVerkabelungMpp - (pKabelDC + verlustStringVerkabelung);
                            // Whatever ideal module power is neither delivered nor lost in cables
                            // counts as mismatch. For example, 5000 − 4700 − 50 − 40 = 210 W.
                            double verlustMismatch = PmoduleGesamtIdeal - pFeld - verlustStringVerkabelung - pKabelDC;
                            pf.EverlustMismatch.NewValue = verlustMismatch * info.StepSize;
                            pf.EgewinnOhmisch.NewValue = gewinnOhmisch * info.StepSize;
                        }
                    }
                    else
                    {
                        // Without irradiance in phase 0, every field reports zero energy and zero
                        // losses.
                        foreach (PVFeld i in m_LFelder)
                        {
                            PVFeld pf = i;
                            pf.EverlustDCKabel.NewValue = 0;
                            pf.EverlustStringVerkabelung.NewValue = 0;
                            pf.EidealUnverschattet.NewValue = 0;
                            pf.Eideal.NewValue = 0;
                            pf.E.NewValue = 0;
                            pf.EverlustTemperatur.NewValue = 0;
                            pf.EverlustDioden.NewValue = 0;
                            pf.EverlustMismatchUser.NewValue = 0;
                            pf.EverlustMismatch.NewValue = 0;
                            pf.EgewinnOhmisch.NewValue = 0;
                        }
                    }

                    E.NewValue = einstrVDE * info.StepSize;
                    P.NewValue = einstrVDE;

                    // Resetting the loop counter and returning Pause ends the step, so the next
                    // step starts again at phase 0.
                    loop = 0;

                    status = SimulationStatus.Pause;
                    break;
            }
            return status;
        }


        /// <summary>
        /// Returns true as soon as any field module that references cb reports the state checked by
        /// Ergebnis_ist_mit_Abschattung_groesser0. If there is no match, it returns false.
        /// </summary>
        private Boolean PruefeModulZustand(IRefModul cb)
        {
            // Walks every module of every string of every field and checks only those whose RefMod
            // equals cb, stopping at the first true result.
            Boolean betroffen = false;
            foreach (PVFeld feld in m_LFelder)
                foreach (List<PVModul> strang in feld.Strang)
                    foreach (PVModul modul in strang)
                    {
                        if (modul.RefMod.Equals(cb))
                        {
                            betroffen |= modul.Ergebnis_ist_mit_Abschattung_groesser0(info.SimulationTime, info.StepSize);
                            if (betroffen) return true;
                        }
                    }
            return false;
        }

        /// <summary>
        /// Returns the irradiance lost to soiling over the step for all modules of one field, in
        /// energy units times area.
        /// </summary>
        private double BerechneVerschmutzungsverlust(PVFeld pf, int StepSize, int monat)
        {
            double verlust = 0;
            for (int s = 0; s < pf.Straenge.Value; s++)
            {
                foreach (PVModul modul in pf.Strang[s])
                {
                    double verschmutzung = modul.RefMod.Modul.Verschmutzung(monat);
                    // Einstrahlung already holds the soiled value, so dividing by (1 − s) restores
                    // the clean irradiance and multiplying by s gives the lost part. For example,
                    // 760 W/m² with s = 0.05 gives 40 W/m², times 1.7 m² is 68 W, and 244800 over
                    // 3600 s.
                    verlust += modul.RefMod.Modul.Einstrahlung / (1 - verschmutzung) * verschmutzung * modul.RefMod.Modul.Area.Value;
                }
            }
            return verlust * StepSize;
        }

        ///<summary>
        /// Initializes this component.
        ///</summary>
        protected override void Initialise()
        {
            // Reference modules are gathered first, so that the module loop below can match each
            // module to one by Id.
            base.Initialise();
            foreach (SubComponent b in base.SubComponents)
            {
                SubComponent ck = b;
                // Only these four exact types count as reference modules; a derived type would not
                // be picked up.
                if (ck.GetType() == typeof(RefPVModulPVSol))
                {
                    m_LMods.Add((IRefModul)ck);
                }
                else if (ck.GetType() == typeof(RefPVModul1D))
                {
                    m_LMods.Add((IRefModul)ck);
                }
                else if (ck.GetType() == typeof(RefPVModul2D))
                {
                    m_LMods.Add((IRefModul)ck);
                }
                else if (ck.GetType() == typeof(RefPVModulSandia))
                {
                    m_LMods.Add((IRefModul)ck);
                }
            }

            foreach (SubComponent i in base.SubComponents)
            {
                SubComponent ck = i;
                if (ck.GetType() == typeof(PVFeld))
                {
                    PVFeld pf = (PVFeld)ck;
                    // One empty list per string is created before any module is assigned, because
                    // module assignment indexes Strang by string number.
                    for (int s = 0; s < pf.Straenge.Value; s++)
                    {
                        List<PVModul> strang = new List<PVModul>();
                        pf.Strang.Add(strang);
                    }
                    m_LFelder.Add(pf);
                }

            }

            foreach (SubComponent j in base.SubComponents)
            {
                SubComponent ck = j;
                if (ck.GetType() == typeof(PVModul))
                {
                    PVModul mod = (PVModul)ck;
                    // If several reference modules share the Id, the last match in the list is
                    // kept. A module whose Ref matches none keeps the RefMod it had, which the
                    // area and STC sums later read.
                    foreach (IRefModul y in m_LMods.Where(t => t.Modul.Id.Value != null && t.Modul.Id.Value == mod.Ref.Value))
                    {
                        mod.RefMod = y;
                    }
                    // Fields with an empty Id never match. Strang.Value counts from 1, so string 1
                    // goes into the list at index 0.
                    foreach (PVFeld pf in m_LFelder.Where(t => !string.IsNullOrEmpty(t.Id.Value)).Where(t => t.Id.Value == mod.PVFeld.Value))
                    {
                        pf.Strang[mod.Strang.Value - 1].Add(mod);
                    }
                    mod.Modul_Konstruierte_TemperaturKomponenteInizialisieren();

                }
            }


            // Reference modules are initialised after all modules are linked and before the field
            // totals below read their Area and PmppSTC.
            foreach (IRefModul z in m_LMods) z.Initialise(info);


            // Total area and STC power are summed over the field's modules and stored before the
            // field's own Initialise runs.
            foreach (PVFeld a in m_LFelder)
            {
                double areaGesamt = 0;
                double stcLeistung = 0;
                for (int s = 0; s < a.Straenge.Value; s++)
                {
                    foreach (PVModul modul in a.Strang[s])
                    {

                        areaGesamt += modul.RefMod.Modul.Area.Value;
                        stcLeistung += modul.RefMod.Modul.PmppSTC;
                    }
                }
                a.GesamtFlaeche = areaGesamt;
                a.STCLeistung = stcLeistung;
                a.Initialise();
            }




            // Timers restart from zero with each initialisation.
            for (int i = 0; i < m_Zeiten.Length; i++)
            {
                m_Zeiten[i] = 0;
            }
        }

        /// <summary>
        /// Joins the timer values, each followed by a comma and space, including after the last
        /// one.
        /// </summary>
        private string GetZeitenText()
        {
            string text = "";
            for (int i = 0; i < m_Zeiten.Length; i++)
            {
                text += m_Zeiten[i] + ", ";
            }
            return text;
        }
        #endregion
    }

}
