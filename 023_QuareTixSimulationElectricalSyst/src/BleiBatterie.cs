/*
 * Simulates a lead-acid battery bank in time steps. Initialise builds a Peukert capacity table
 * from the t/C parameters and a DOD-to-cycle-count table. Each SimulateTimeStep then splits the
 * power on InP evenly over all cells, applies self-discharge, and runs either a discharge or a
 * charge iteration that finds the cell current whose average voltage over the step delivers that
 * power. Both iterations update the shared removed charge CEntnommen, SOC, SOC_C10, DOD and the
 * cell voltage UEinzelzelle. When a discharge phase ends, the discharged charge is weighted by
 * depth of discharge into a cycle load, which lowers usable capacity and SOH and counts
 * replacements.
 */
using QuareTix.Simulation;
using System.Linq;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    ///  Bleibatterie-Komponente
    /// </summary>
    public class BleiBatterie : Component
    {
        /// <summary>
        ///  Initialisiert eine neue Instanz der BleiBatterie-Klasse
        /// </summary>
        /// <param name="name">Bezeichnung der Komponente</param>
        /// <param name="info">Simulationsinformationen</param>
        public BleiBatterie(string name, SimulationInfo info) : base(name, info)
        {
            // Ports are bound to this component; InP is the only input, and SimulateTimeStep waits
            // until it has a new value.
            InP = new AveragePort(this, "InP", info, PowerContext.Instance, PortClassification.Input);
            SOC = new Port<double>(this, "SOC", info, SOCContext.Instance, PortClassification.Output);
            SOC10 = new Port<double>(this, "SOC10", info, SOCContext.Instance, PortClassification.Output);
            CBatt = new Port<double>(this, "CBatt", info, Capacitance.Instance, PortClassification.Output);
            OutP = new AveragePort(this, "OutP", info, PowerContext.Instance, PortClassification.Output);
            OutU = new Port<double>(this, "OutU", info, VoltageContext.Instance, PortClassification.Output);
            OutPMaxNext = new AveragePort(this, "OutPMaxNext", info, PowerContext.Instance, PortClassification.Output);

            // State variables carry values from one time step to the next; all of them are reset
            // in Initialise except DOD and MehrAlsMöglich.
            CEntnommen = new StateVariable<double>(this, "CEntnommen", info, Capacitance.Instance);
            DOD = new StateVariable<double>(this, "DOD", info, Faktor0bis1.Instance);
            CEntladeBilanz = new StateVariable<double>(this, "CEntladeBilanz", info, Capacitance.Instance);
            Zyklenbelastung = new StateVariable<double>(this, "Zyklenbelastung", info, Faktor0bis1.Instance);
            ZyklenbelastungBeimTausch = new StateVariable<double>(this, "ZyklenbelastungBeimTausch", info, Faktor0bis1.Instance);
            SOH = new StateVariable<double>(this, "SOH", info, Faktor0bis1.Instance);
            SOC_C10 = new StateVariable<double>(this, "SOC_C10", info, Faktor0bis1.Instance);
            BatterieTausch = new StateVariable<int>(this, "BatterieTausch", info, NumberOf.Instance);
            MehrAlsMöglich = new StateVariable<bool>(this, "MehrAlsMöglich", info, YesNo.Instance);

            // t and C are paired arrays (discharge time in hours and capacity) for the Peukert
            // table; ZyklenDOD and ZyklenAnzahl are paired arrays for the cycle-life table.
            CNenn = new Parameter<double>(this, "CNenn", Capacitance.Instance);
            C = new ParameterArray<double>(this, "C", Capacitance.Instance);
            t = new ParameterArray<double>(this, "t", HourTime.Instance);
            Ri = new Parameter<double>(this, "Ri", Resistance.Instance);
            BauartId = new GuidParameter(this, "BauartId", GuidContext.Instance);
            Selbstentladung = new Parameter<double>(this, "Selbstentladung", Faktor0bis1.Instance);
            ZyklenDOD = new ParameterArray<double>(this, "ZyklenDOD", Faktor0bis1.Instance);
            ZyklenAnzahl = new ParameterArray<double>(this, "ZyklenAnzahl", NumberOf.Instance);
            DODmax = new Parameter<double>(this, "DODmax", Faktor0bis1.Instance);
            AnzahlZellenSeriell = new Parameter<int>(this, "AnzahlZellenSeriell", NumberOf.Instance);
            AnzahlZellenParallel = new Parameter<int>(this, "AnzahlZellenParallel", NumberOf.Instance);
        }

        /// <summary>
        /// Eingangsleitung Leistung
        /// </summary>
        public AveragePort InP;

        /// <summary>
        /// SOC
        /// </summary>
        public Port<double> SOC;

        /// <summary>
        /// SOC10
        /// </summary>
        public Port<double> SOC10;

        /// <summary>
        /// CBatt
        /// </summary>
        public Port<double> CBatt;

        /// <summary>
        /// Ausgangsleitung Leistung
        /// </summary>
        public AveragePort OutP;

        /// <summary>
        /// OutU
        /// </summary>
        public Port<double> OutU;

        /// <summary>
        /// OutPMaxNext
        /// </summary>
        public AveragePort OutPMaxNext;

        /// <summary>
        /// Entnommene Ladung
        /// </summary>
        public StateVariable<double> CEntnommen;

        /// <summary>
        /// DOD
        /// </summary>
        public StateVariable<double> DOD;

        /// <summary>
        /// Entladebilanz seit dem letzten Laden
        /// </summary>
        public StateVariable<double> CEntladeBilanz;

        /// <summary>
        /// Zyklenbelastung
        /// </summary>
        public StateVariable<double> Zyklenbelastung;

        /// <summary>
        /// ZyklenbelastungBeimTausch
        /// </summary>
        public StateVariable<double> ZyklenbelastungBeimTausch;

        /// <summary>
        /// SOH
        /// </summary>
        public StateVariable<double> SOH;

        /// <summary>
        /// SOC bezogen auf C10-Kapaität
        /// </summary>
        public StateVariable<double> SOC_C10;

        /// <summary>
        /// Anzahl Batterietausche
        /// </summary>
        public StateVariable<int> BatterieTausch;

        /// <summary>
        /// Merker, ob mehr Entnahme abverlangt wird als möglich.
        /// </summary>
        public StateVariable<bool> MehrAlsMöglich;

        /// <summary>
        /// Nennkapazität
        /// </summary>
        public Parameter<double> CNenn;

        /// <summary>
        /// Kapazitäten
        /// </summary>
        public ParameterArray<double> C;

        /// <summary>
        /// Entladezeit in Stunden
        /// </summary>
        public ParameterArray<double> t;

        /// <summary>
        /// Innenwiderstand
        /// </summary>
        public Parameter<double> Ri;

        /// <summary>
        /// BauartId
        /// </summary>
        public GuidParameter BauartId;

        /// <summary>
        /// Selbstentladung pro Monat
        /// </summary>
        public Parameter<double> Selbstentladung;

        /// <summary>
        /// DOD-Stützstellen der Zyklenbelastung
        /// </summary>
        public ParameterArray<double> ZyklenDOD;

        /// <summary>
        /// Anzahlen der Zyklen bei DOD-Stützstellen
        /// </summary>
        public ParameterArray<double> ZyklenAnzahl;

        /// <summary>
        /// Maximale DOD im Systembetrieb
        /// </summary>
        public Parameter<double> DODmax;

        /// <summary>
        /// Anzahl der in Reihe geschalteten Zellen
        /// </summary>
        public Parameter<int> AnzahlZellenSeriell;

        /// <summary>
        /// Anzahl der im Verbund geschalteten Zellen
        /// </summary>
        public Parameter<int> AnzahlZellenParallel;

        /// <summary>
        /// Built from BauartId in Initialise; its Bauart selects the rest-voltage coefficients and
        /// the reference DOD.
        /// </summary>
        private BatterieBauart BatterieBauart;

        /// <summary>
        /// Maps discharge time in hours to available capacity, so a current turned into a Peukert
        /// time gives the capacity reachable at that current.
        /// </summary>
        private LinearInterpolation PeukertTabelle;

        private double PeukertBasisStromDurchZelle;

        /// <summary>
        /// Current that empties the C(10 h) capacity in 10 hours; for example, C(10) = 100 Ah gives
        /// 10 A.
        /// </summary>
        private double PeukertKapa10;

        /// <summary>
        /// Cycle count over DOD, extended to DOD 0.01 and DOD 1 where the given support points stop
        /// short.
        /// </summary>
        private LinearInterpolation ZyklenbelastungTabelle;

        /// <summary>
        /// Last accepted single-cell voltage; OutU multiplies it by the series count, and an
        /// aborted iteration leaves it unchanged.
        /// </summary>
        private double UEinzelzelle;

        /// <summary>
        /// Used as a voltage: added to the charge voltage in UBat0VonSOC and subtracted from the
        /// full-charge discharge voltage in DifferenzMitVerlust.
        /// </summary>
        private static double RoundTripEff
        {
            get { return 0.075; }
        }

        private static double PeukertExponent
        {
            get { return 1.25; }
        }

        /// <summary>
        /// Divisor for relative current (current / nominal capacity) in both iterations.
        /// </summary>
        private double CNennLin
        {
            get { return CNenn.Value; }
        }

        /// <summary>
        ///  Initialisiert die Simulation
        /// </summary>
        protected override void Initialise()
        {
            // Base initialisation runs first, so parameter values and the old SOC10 value are
            // available to the lines below.
            base.Initialise();

            BatterieBauart = new BatterieBauart(BauartId.Value);
            // Interpolation für C10-KapaitätC
            PeukertTabelle = new LinearInterpolation(t.Value, C.Value);
            // Referenzentladezeit für Peukert
            PeukertBasisStromDurchZelle = 10;
            // Stromstärke bei Referenzentladezeit
            PeukertKapa10 = PeukertTabelle.GetLinearY(PeukertBasisStromDurchZelle) / PeukertBasisStromDurchZelle;
            // Interpolation für Lade/Entladezyklen
            ZyklenbelastungTabelle = PZyklenbelastungenInterpolieren(ZyklenDOD.Value, ZyklenAnzahl.Value, BatterieBauart.Bauart);
            // Zyklenbelastung zurücksetzen
            Zyklenbelastung.Value = 0;
            // Akkugesundheitszustand
            SOH.Value = 1;
            // Anzahl Batterietausche
            BatterieTausch.Value = 0;
            // Zyklenbelastung bei letztem Tausch
            ZyklenbelastungBeimTausch.Value = 0;
            // Beginn SOC
            SOC_C10.Value = SOC10.OldValue;

            // Initial removed charge follows from the incoming SOC10 with the plain nominal
            // capacity. For example, SOC 0.8 and CNenn 100 Ah give 20 Ah. The cycle load was just
            // zeroed, so the capacity factor is 1 and SOCVonCEntnommen gives back the same SOC.
            var CEntnommenStart = (1 - SOC_C10.Value) * CNenn.Value;
            CEntnommen.Value = CEntnommenStart;
            CEntladeBilanz.Value = 0;
            // Startwert Zellspannung
            UEinzelzelle = 2;
        }

        /// <summary>
        ///  Diese Methode führt den Zeitschritt der Simulation aus
        /// </summary>
        /// <param name="requestedStepSize">angeforderte Schrittweite</param>
        /// <param name="requestedNextStepSize">angeforderte Schrittweite für den folgenden Zeitschritt</param>
        /// <returns>Simulationsstatus</returns>
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Das Knotenpotential vom benachbarten Knoten muss an den angeschlossenen Ports verfügbar sein.
            if (!InPAvailable())
            {
                // Without a new input power nothing is changed, not even self-discharge, so the
                // step can be retried once InP is available.
                return SimulationStatus.NotCalculated;
            }

            // SelbstEntladung Bestimmen und Abziehen
            var Selb = BatterieselbstEntladung();

            // Merker für Entnahmebegrenzung zurücksetzen
            MehrAlsMöglich.Value = false;

            // Zur Bestimmung des Integrationsverhaltens innerhalb des Zeitinkrements Strom an der Batterie bestimmen
            double IBaterie = InP.NewValue / (AnzahlZellenParallel.Value * AnzahlZellenSeriell.Value);

            // Aus der Komponentenkennlinie und der Leistung den anliegenden Strom bestimmen
            double IE = 0;
            // A negative input power means energy is drawn from the battery. IBaterie is the power
            // per cell, because the total is divided by the number of series and parallel cells.
            if (InP.NewValue < 0)
            {
                // Entnommene Ladung vor der Entladung merken
                double Cvor = CEntnommen.Value;
                // On success this returns the negative per-cell power. It returns 0 when the
                // iteration aborts or no charge can be removed, and only then must SOC be
                // recomputed so that the self-discharge already added still shows.
                IE = Batterieentladung(IBaterie);

                if (IE >= 0)
                {
                    AktualisiereSOCundCEntnommen(Selb);
                }

                // Cvor was read after self-discharge, so the balance only counts charge removed by
                // the load.
                CEntladeBilanz.Value += CEntnommen.Value - Cvor;
            }
            else
            {
                // Falls Endpunkt erreicht, Zyklenbelastung berechnen
                if (CEntladeBilanz.Value > 0)
                {
                    // The first non-discharging step after a discharge phase closes that
                    // half-cycle: the accumulated balance is turned into cycle load once, then
                    // cleared so it is not counted again.
                    BatterieZyklenbelastung();
                    CEntladeBilanz.Value = 0;
                }

                // Zero input power skips charging and leaves IE at 0, so the branch below still
                // updates SOC for self-discharge.
                if (IBaterie > 0)
                {
                    IE = Batterieladung(IBaterie);
                }

                // A successful charge returns positive power and has already updated SOC; this
                // catches the idle case and the aborted charge.
                if (IE <= 0)
                {
                    AktualisiereSOCundCEntnommen(Selb);
                }
            }

            // Maximale Entnahmeleistung für den nächsten Zeitschritt (Peukert)
            double PeukertFakt = PeukertExponent;
            // With exponent 1.25 the outer power is 1/(1-1.25) = -4. This solves CEntnommen = 0.8
            // · kapa10^1.25 · 10 · I^(1-1.25) for I. Example: kapa10 10 A gives a divisor of about
            // 142.3, so 20 Ah removed gives (20/142.3)^-4 ≈ 2560 A. With nothing removed, Math.Pow
            // returns positive infinity.
            double IEntnahmeGrenze = System.Math.Pow(CEntnommen.Value / (0.8 * System.Math.Pow(PeukertKapa10, PeukertFakt) * PeukertBasisStromDurchZelle), 1 / (1 - PeukertFakt));
            // The per-cell current limit is scaled by 1.8 and the total cell count to give the
            // power limit for the whole bank.
            double PEntnahmeGrenze = IEntnahmeGrenze * 1.8 * AnzahlZellenParallel.Value * AnzahlZellenSeriell.Value;
            OutPMaxNext.NewValue = PEntnahmeGrenze;

            // wenn SOC-Sprung und Schrittweite groß -> Voriger Zeitschritt wird gewiederholt mit verkleinerter Schrittweite
            if (System.Math.Abs(SOC10.NewValue - SOC10.OldValue) > 0.01 && info.StepSize > 60)
            {
                return SimulationStatus.Repeat;
            }

            if (info.SimulationTime == 39600)
            {
                System.Console.WriteLine();
            }

            // Ergebnisse zurückgeben, Konvergenz bestätigen
            CBatt.NewValue = CNenn.Value * KapazitaetsFaktor(Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value);
            // IE is power per cell, so multiplying by the cell count gives bank power, negative
            // while discharging.
            OutP.NewValue = IE * (AnzahlZellenParallel.Value * AnzahlZellenSeriell.Value);
            // Only the series count adds up voltage; parallel strings share it.
            OutU.NewValue = UEinzelzelle * AnzahlZellenSeriell.Value;
            return SimulationStatus.Converged;
        }

        private void AktualisiereSOCundCEntnommen(double Selb)
        {
            // Converts the self-discharged Ah of this step into an equivalent current, e.g. 0.01
            // Ah over 60 s gives 0.6 A. That current picks the Peukert capacity used for SOC.
            double SelbAhProSek = Selb / info.StepSize * 3600;
            SOC.NewValue = NeuerLadezustandAusCEntnommen(SelbAhProSek, CEntnommen.Value);
            SOC_C10.Value = SOCVonCEntnommen();
            SOC10.NewValue = SOC_C10.Value;
        }

        /// <summary>
        /// Finds the charging current per cell whose current times average voltage over the step
        /// matches the requested per-cell power. It then moves CEntnommen, SOC, SOC10 and DOD and
        /// returns the power actually taken. It returns 0 without changing state when it does not
        /// converge within 20 runs.
        /// </summary>
        private double Batterieladung(double IBLd)
        {
            // Target energy per cell for the step, in watt-seconds.
            var dtInh = IBLd * info.StepSize;
            double fI = 0;
            double IEl = 0;
            // Rest voltage is taken once at the starting SOC and stays fixed for both ends of the
            // step.
            double UL = RuheSpannungVonSOC(BatterieBauart.Bauart, SOC_C10.Value);
            // First guess assumes about 2.2 V per cell; the first loop pass raises it by 10 %.
            double IE = IBLd / 2.2;
            double Cnt = 0;
            double SOCNeu = 0;
            double UeinZ1 = 0;
            double UBatZeit = 0;
            double UmLadeReadjustFactor = 0.1;
            double UBtAus = 0;

            bool Abbruch = false;
            int countRuns = 0;
            // Multiplicative correction: each pass scales the current by the ratio of target
            // energy to computed energy. For example, a target of 22 W and a guess of 11 A at an
            // average of 2.3 V give 25.3 W, a factor of about -0.13 and about 9.6 A next. The loop
            // stops when the mismatch is under 0.1 %.
            while (System.Math.Abs(UmLadeReadjustFactor) > 0.001)
            {
                // Stromvermehrung pro Schritt bestimmen
                IE *= (UmLadeReadjustFactor + 1);
                Cnt = (IE * info.StepSize) / 3600;
                IEl = Quotient(IE, CNennLin);
                UeinZ1 = UBat0VonSOC(UL, SOC_C10.Value, IEl);
                // The end-of-step SOC adds the charged Ah relative to nominal capacity; the
                // capacity factor is not applied here.
                SOCNeu = SOC_C10.Value + IE * info.StepSize / 3600 / CNenn.Value;
                UBatZeit = UBat0VonSOC(UL, SOCNeu, IEl);
                UBtAus = UBatZeit;
                // Average of the start and end voltages (trapezoid), giving mean power over the
                // step.
                fI = IE * (UeinZ1 + UBatZeit) / 2;

                // Restdifferenz für Bestimmung Wert über Änderungsfaktor bestimmen
                double dtRestNTLSM = info.StepSize * fI;
                UmLadeReadjustFactor = dtInh / dtRestNTLSM - 1;

                // Sicherheitsabfrage
                countRuns++;
                if (countRuns > 20)
                {
                    UBtAus = 0;
                    Abbruch = true;
                    break;
                }
            }

            if (Abbruch)
            {
                return 0;
            }
            else
            {
                // Wurde die erlaubte Kapazität unterschritten.
                if (CEntnommen.Value - Cnt < 0)
                {
                    // Rest der tatsächlich in der Zeit aufnehmbare Kapazität
                    Cnt = CEntnommen.Value;

                    IE = Cnt / info.StepSize * 3600;
                    IEl = Quotient(IE, CNennLin);
                    UeinZ1 = UBat0VonSOC(UL, SOC_C10.Value, IEl);
                    SOCNeu = 1;
                    UBatZeit = UBat0VonSOC(UL, SOCNeu, IEl);
                    UBtAus = UBatZeit;
                    fI = IE * (UeinZ1 + UBatZeit) / 2;
                }

                // SOC_C10 comes from CEntnommen and the aged nominal capacity, while SOC uses the
                // Peukert capacity at the charging current, so the two can differ.
                CEntnommen.Value -= Cnt;
                SOC_C10.Value = SOCVonCEntnommen();
                var t10 = NeuerLadezustandAusCEntnommen(IE, CEntnommen.Value);
                SOC.NewValue = t10;
                SOC10.NewValue = SOC_C10.Value;

                DOD.Value = 1 - t10;

                UEinzelzelle = UBtAus;
                return fI;
            }
        }

        /// <summary>
        /// Discharge counterpart of Batterieladung. The voltages come from the discharge curve at
        /// the removed charge before and after the step instead of a charge-voltage formula. The
        /// result is accepted only while DOD stays within DODmax, and otherwise the step is cut to
        /// the charge still allowed.
        /// </summary>
        private double Batterieentladung(double IBEnt)
        {
            // The caller passes negative power for discharge; it is flipped so the iteration works
            // with positive values.
            IBEnt = -IBEnt;
            bool Abbruch = false;
            double fI = 0;
            var dtInh = IBEnt * info.StepSize;
            // First guess assumes about 1.9 V per cell.
            double IEn = IBEnt / 1.9;
            double Cnt = 0;
            double UmRukReadjustFactor = 0.1;
            int countRuns = 0;
            double UBtAus = 0;
            while (System.Math.Abs(UmRukReadjustFactor) > 0.001)
            {
                // Stromvermehrung bestimmen 
                IEn *= (UmRukReadjustFactor + 1);
                Cnt = (IEn * info.StepSize) / 3600;

                // Spannung bestimmen
                double[] Bat_UIT0NTVS = EntladeSpannungen(CEntnommen.Value, Cnt, CNennLin, IEn, PeukertKapa10, PeukertBasisStromDurchZelle, PeukertTabelle, Ri.Value, Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value, BatterieBauart.Bauart);
                UBtAus = Bat_UIT0NTVS[1];
                var I1NTVS = IEn * Bat_UIT0NTVS[0];
                var I2NTVS = IEn * Bat_UIT0NTVS[1];

                // Restdifferenz für Bestimmung Wert über Änderungsfaktor bestimmen
                fI = (I1NTVS + I2NTVS) / 2;
                var dtInhaltIstNTVS = info.StepSize * fI;

                UmRukReadjustFactor = dtInh / dtInhaltIstNTVS - 1;

                // Sicherheitsabfrage
                countRuns++;
                // A negative current or voltage means the requested power cannot be delivered. The
                // flag is set and 0 returned with CEntnommen unchanged, apart from self-discharge.
                if (IEn < 0 || Bat_UIT0NTVS[0] < 0 || Bat_UIT0NTVS[1] < 0 || countRuns > 20)
                {
                    Abbruch = true;
                    break;
                }
            }

            if (Abbruch)
            {
                MehrAlsMöglich.Value = true; // für SOC Anpassung
                return 0;
            }
            else
            {
                var CEntNeu = CEntnommen.Value + Cnt;
                // Test SOC after the step, using the Peukert capacity at the found current.
                var t9 = NeuerLadezustandAusCEntnommen(IEn, CEntNeu);
                var D1nzNTVS = 1 - t9;
                // Within the allowed depth the full step is accepted and the cell voltage is
                // updated.
                if (D1nzNTVS <= DODmax.Value)
                {
                    CEntnommen.Value += Cnt;
                    SOC.NewValue = t9;
                    SOC_C10.Value = SOCVonCEntnommen();
                    SOC10.NewValue = SOC_C10.Value;

                    DOD.Value = 1 - t9;

                    UEinzelzelle = UBtAus;
                    return -fI;
                }
                else
                {
                    // DOD = removed / Peukert capacity, so the limit DODmax is reached at DODmax
                    // times the aged capacity. Subtracting what is already removed leaves the Ah
                    // still allowed. Example: DODmax 0.5, capacity 90 Ah and 40 Ah removed leave 5
                    // Ah.
                    double CabEntrNTVS = DODmax.Value * (PeukertTabelle.GetLinearY(PeukertZeit(PeukertKapa10, PeukertBasisStromDurchZelle, IEn)) * KapazitaetsFaktor(Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value)) - CEntnommen.Value;
                    if (CabEntrNTVS <= 0)
                    {
                        MehrAlsMöglich.Value = true;

                        return 0;
                    }
                    else
                    {
                        // Power is scaled by the same fraction as the charge. Taking 5 Ah of a 10
                        // Ah step halves fI. UEinzelzelle is not updated in this branch.
                        fI *= CabEntrNTVS / Cnt;
                        CEntnommen.Value += CabEntrNTVS;
                        SOC.NewValue = NeuerLadezustandAusCEntnommen(IEn, CEntnommen.Value);
                        SOC_C10.Value = SOCVonCEntnommen();
                        SOC10.NewValue = SOC_C10.Value;

                        DOD.Value = 1 - SOC.NewValue;
                        return -fI;
                    }
                }
            }
        }

        /// <summary>
        /// Turns the discharge phase just ended into cycle load. The discharged charge is weighted
        /// by its depth and divided by the lifetime throughput at the reference depth. SOH follows
        /// from that, and a replacement is counted when SOH falls below zero.
        /// </summary>
        private void BatterieZyklenbelastung()
        {
            var c = ZyklenGewichtung(BatterieBauart.Bauart, DOD.Value, ZyklenbelastungTabelle) * CEntladeBilanz.Value;

            Zyklenbelastung.Value += ZyklenbelastungsAnteil(BatterieBauart.Bauart, c, ZyklenbelastungTabelle, CNenn.Value);

            // Gesundheitszustand seit dem letzten Tausch
            SOH.Value = 1 - (Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value);

            // Batterie verbraucht: Tausch
            if (SOH.Value < 0)
            {
                // The overshoot below zero is carried into the new battery. For example, a load of
                // 1.05 since the last replacement gives SOH -0.05, which becomes 0.95. The
                // replacement mark is set so that the load since then is 0.05, matching the new
                // SOH.
                var UbrigSOH = SOH.Value;

                SOH.Value = 1 + UbrigSOH;
                BatterieTausch.Value += 1;
                ZyklenbelastungBeimTausch.Value = Zyklenbelastung.Value + UbrigSOH;
            }
        }

        /// <summary>
        /// Example: CNenn 100 Ah, cycle load 0.5 (factor 0.9) and 45 Ah removed give SOC 0.5.
        /// </summary>
        private double SOCVonCEntnommen()
        {
            return 1 - (CEntnommen.Value / (CNenn.Value * KapazitaetsFaktor(Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value)));
        }

        /// <summary>
        /// Unlike SOCVonCEntnommen, the capacity here depends on the current via the Peukert time.
        /// Higher currents give a shorter time, so a lower table capacity and a lower SOC for the
        /// same removed charge.
        /// </summary>
        private double NeuerLadezustandAusCEntnommen(double I_Ampere, double C)
        {
            var UablesNT = PeukertTabelle.GetLinearY(PeukertZeit(PeukertKapa10, PeukertBasisStromDurchZelle, I_Ampere));
            var Cc = UablesNT * KapazitaetsFaktor(Zyklenbelastung.Value - ZyklenbelastungBeimTausch.Value);
            return 1 - (C / Cc);
        }

        private double BatterieselbstEntladung()
        {
            // Self-discharge is proportional to the charge still stored, with SOC clamped to 0..1
            // so it never turns negative or exceeds nominal.
            double c = CNenn.Value * System.Math.Max(System.Math.Min(SOC_C10.Value, 1), 0);
            // The monthly rate is spread over 2592000 s (30 days). Example: rate 0.03, 80 Ah
            // stored and a 3600 s step give about 0.0033 Ah.
            var SelbAh = ((Selbstentladung.Value * c) * info.StepSize) / 2592000;
            CEntnommen.Value += SelbAh;
            return SelbAh;
        }

        /// <summary>
        /// Builds a voltage-over-removed-charge curve for the given current and returns the
        /// voltages at the start and end of the step's charge. Index 0 is the start and index 1 is
        /// the end.
        /// </summary>
        private static double[] EntladeSpannungen(double cEntnommen, double cSchritt, double cNenn, double strom, double kapa10, double basisStrom, LinearInterpolation peukertTabelle, double ri, double zyklenbelastung, Bauart bauart)
        {
            // Relativer Strom und verfügbare Kapazität bestimmen
            double IRelativ = Quotient(strom, cNenn);
            double tPeukert = PeukertZeit(kapa10, basisStrom, strom);
            double Kapazitaet = peukertTabelle.GetLinearY(tPeukert);
            Kapazitaet *= KapazitaetsFaktor(zyklenbelastung);

            // Support points at 0, 5, 50, 80 and 100 % of the capacity reachable at this current
            // after ageing.
            double[] xRefStützstellen = new double[5];
            xRefStützstellen[0] = 0 * Kapazitaet;
            xRefStützstellen[1] = 0.05 * Kapazitaet;
            xRefStützstellen[2] = 0.5 * Kapazitaet;
            xRefStützstellen[3] = 0.8 * Kapazitaet;
            xRefStützstellen[4] = 1 * Kapazitaet;

            // An den Stützstellen Spannungen bestimmen
            double UInnen = Spannungsabfall(strom, ri);
            double URuheVoll = RuheSpannungVonSOC(bauart, 1);
            double UVoll = Differenz(URuheVoll, UInnen);
            // The 5 % point sits the same IR drop plus a further 0.075 V lower than the
            // full-charge point.
            double UVollMitVerlust = DifferenzMitVerlust(URuheVoll, UInnen, RoundTripEff);

            double[] xReal = new double[5];
            xReal[0] = UVoll;
            xReal[1] = UVollMitVerlust;
            // The 50/80/100 % voltages use the capacity at the 10 h reference time, not the
            // current-dependent one, and are blended by relative current.
            xReal[2] = UEntladung50(peukertTabelle.GetLinearY(basisStrom), IRelativ);
            xReal[3] = UEntladung80(peukertTabelle.GetLinearY(basisStrom), IRelativ);
            xReal[4] = UEntladung100(peukertTabelle.GetLinearY(basisStrom), IRelativ);

            LinearInterpolation vSpannung = new LinearInterpolation(xRefStützstellen, xReal);
            return new double[] { vSpannung.GetLinearY(cEntnommen), vSpannung.GetLinearY(cEntnommen + cSchritt) };
        }

        // #### Hilfsfunktionen ####
        private static double Quotient(double x, double x0)
        {
            return x / x0;
        }

        private static double PeukertZeit(double kapa10, double basisStrom, double strom)
        {
            // Peukert time in hours. A current equal to kapa10 gives 10 h, and twice kapa10 gives
            // 10/2^1.25 ≈ 4.2 h.
            return System.Math.Pow(kapa10, PeukertExponent) * basisStrom / System.Math.Pow(strom, PeukertExponent);
        }

        private static double RuheSpannungVonSOC(Bauart bauart, double SOC)
        {
            double a, b;
            switch (bauart)
            {
                case Bauart.VerschlossenGel:
                    a = 1.93;
                    b = 0.0022;
                    break;
                case Bauart.Geschlossen:
                    a = 1.95;
                    b = 0.0015;
                    break;
                default:
                    a = 1.94;
                    b = 0.0018;
                    break;
            }
            // Linear in SOC given in percent; e.g. the gel coefficients give 1.93 + 0.0022 · 100 =
            // 2.15 V at SOC 1.
            return a + b * SOC * 100;
        }

        private static double Spannungsabfall(double strom, double ri)
        {
            return strom * ri;
        }

        private static double Differenz(double a, double b)
        {
            return a - b;
        }

        /// <summary>
        /// Subtracts the loss as a fixed amount, not as a ratio.
        /// </summary>
        private static double DifferenzMitVerlust(double a, double b, double verlust)
        {
            return a - b - verlust;
        }

        private static double UEntladung50(double kapazitaet, double IRelativ)
        {
            return SpannungsPolynom(kapazitaet, IRelativ, -3.0E-11, 2.0E-07, -0.0005, 1.9596, 1.623, 2);
        }

        private static double UEntladung80(double kapazitaet, double IRelativ)
        {
            return SpannungsPolynom(kapazitaet, IRelativ, -2.0E-11, 1.0E-07, -0.0003, 1.8082, 1.567, 1.92);
        }

        private static double UEntladung100(double kapazitaet, double IRelativ)
        {
            return SpannungsPolynom(kapazitaet, IRelativ, -2.0E-11, 1.0E-07, -0.0003, 1.7354, 1.505, 1.82);
        }

        private static double SpannungsPolynom(double x, double IRelativ, double a, double b, double c, double d, double e, double f)
        {
            // Below a capacity of 1600 the voltage is a cubic in capacity; from 1600 up it is the
            // constant e. The result is then blended toward f by relative current: at IRelativ 0
            // it is f, at 1 it is U. Example: e 1.623, f 2 and IRelativ 0.1 give 1.962 V.
            double U = x < 1600 ? a * x * x * x + b * x * x + c * x + d : e;
            return (U - f) * IRelativ + f;
        }

        private static double ZyklenGewichtung(Bauart bauart, double DOD, LinearInterpolation Cn)
        {
            // A zero depth returns weight 1 instead of dividing by zero.
            if (DOD == 0)
            {
                return 1;
            }

            double U1 = ReferenzDOD(bauart);
            double a = Cn.GetLinearY(U1);
            // Ratio of lifetime throughput at the reference depth to that at the actual depth. For
            // example, reference 0.4 with 1000 cycles and DOD 0.8 with 400 cycles give 400/320 =
            // 1.25, so deeper cycles count more.
            return U1 * a / DOD / Cn.GetLinearY(DOD);
        }

        private static double ZyklenbelastungsAnteil(Bauart bauart, double c, LinearInterpolation Cn, double Tot)
        {
            double ec = ReferenzDOD(bauart);
            double d = Cn.GetLinearY(ec);
            // Lifetime throughput is cycles at the reference depth times that depth times nominal
            // capacity. For example, 1000 cycles, 0.4 and 100 Ah give 40000 Ah, so 40 weighted Ah
            // add 0.001.
            return c / (d * ec * Tot);
        }

        private static double ReferenzDOD(Bauart a)
        {
            double ret;
            switch (a)
            {
                case Bauart.VerschlossenGel:
                    ret = 0.4;
                    break;
                case Bauart.Geschlossen:
                    ret = 0.6;
                    break;
                default:
                    ret = 0.4;
                    break;
            }

            return ret;
        }

        private static double KapazitaetsFaktor(double zyklenbelastung)
        {
            // A cycle load of 1 leaves 80 % of nominal capacity.
            return 1 - 0.2 * zyklenbelastung;
        }

        private static LinearInterpolation PZyklenbelastungenInterpolieren(double[] dod, double[] zyklen, Bauart bauart)
        {
            var cycleDodListX = dod.ToList();
            var cycleCountListY = zyklen.ToList();
            var original = new LinearInterpolation(cycleDodListX.ToArray(), cycleCountListY.ToArray());
            double iCaseLbound = double.PositiveInfinity;
            double iCaseUbound = double.NegativeInfinity;
            foreach (double wert in dod)
            {
                iCaseLbound = System.Math.Min(iCaseLbound, wert);
                iCaseUbound = System.Math.Max(iCaseUbound, wert);
            }

            // Prepending at the front and appending at the end keep the table ordered only if the
            // given DOD points are ascending.
            if (iCaseLbound > 0)
            {
                // Erweiterung Zyklenbelastung bis zu DOD=0
                cycleDodListX.Insert(0, 0.01);

                // Zyklenanzahl bei DOD 0,01 so wählen, dass der Ladungsdurchsatz dem bei der Referenz-DOD entspricht
                double ass = ReferenzDOD(bauart);
                // Chosen so throughput at DOD 0.01 equals that at the reference depth. For
                // example, reference 0.4 with 1000 cycles gives 400/0.01 = 40000 cycles.
                cycleCountListY.Insert(0, ass * original.GetLinearY(ass) / cycleDodListX[0]);
            }

            if (iCaseUbound < 1)
            {
                // Slope of the last two points, extrapolated linearly to DOD 1; this needs at
                // least two points after any prepend.
                var PnoDDP = (cycleCountListY.Last() - cycleCountListY[cycleCountListY.Count() - 2]) / (cycleDodListX.Last() - cycleDodListX[cycleDodListX.Count() - 2]);
                cycleDodListX.Insert(cycleDodListX.Count(), 1);
                cycleCountListY.Insert(cycleCountListY.Count(), cycleCountListY.Last() + (1 - cycleDodListX[cycleDodListX.Count() - 2]) * PnoDDP);
            }

            return new LinearInterpolation(cycleDodListX.ToArray(), cycleCountListY.ToArray());
        }

        private static double UBat0VonSOC(double URuhe, double SOC, double IRelativ)
        {
            // The charge voltage rises with the square of SOC, and more steeply at higher relative
            // current. Example: SOC 1 and IRelativ 0.1 add 0.365 V to the rest voltage plus the
            // 0.075 V offset.
            return URuhe + RoundTripEff + SOC * SOC * (0.35 + 0.15 * IRelativ);
        }

        private bool InPAvailable()
        {
            // Das Knotenpotential vom benachbarten Knoten muss an den angeschlossenen Ports verfügbar sein.
            return InP.NewValueAvailable;
        }
    }
}
