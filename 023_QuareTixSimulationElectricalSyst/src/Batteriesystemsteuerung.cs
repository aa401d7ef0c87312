/*
 * Simulates the controller of a PV, battery and grid system. Each time step it picks one of eight
 * control states from PV power, load power and state of charge, sets the power requested from the
 * battery, and then splits the resulting flows among PV, battery, load and grid. SimulateTimeStep
 * runs in two phases selected by loop: phase 0 chooses the state through
 * BestimmeAktuellenRegelzustand and writes OutP_batt, and phase 1 waits for InP_batt and then
 * writes the energy SumPorts and I_grid. The charge-cycle states Boost, Full and Equal share the
 * SummeLadeZeit counter, which phase 1 advances and ResetLadezustand clears. FullEnde and
 * EqualizingEnde record when the last Full or Equal cycle ended, so BeginnLadezyklus can tell when
 * the next one is due.
 */
using System;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Component whose parameters, ports and state variables are all created in the constructor;
    /// the efficiency spline is created later, in Initialise.
    /// </summary>
    public class Batteriesystemsteuerung : Component
    {
        #region Parameters

        #region Maximaler Leistungsstrom

        /// <summary>
        /// Maximaler Batterieentladestrom
        /// </summary>
        public Parameter<double> P_entmax;

        /// <summary>
        /// Maximaler Batterieladestrom
        /// </summary>
        public Parameter<double> P_ladmax;

        /// <summary>
        /// Nennleistung des Wechselrichters
        /// </summary>
        public Parameter<double> P_Nenn;

        /// <summary>
        /// PzuNenn-Array des Wechselrichters
        /// </summary>
        public ParameterArray<double> PzuPnenn_x;

        /// <summary>
        /// AC/DC Wirkungsgrad des Wechselrichters
        /// </summary>
        public ParameterArray<double> EtaACDC_y;

        #endregion

        #region Ladezyklen und -zeiten

        /// <summary>
        /// Ladezeitraum [d] bei dem eine Full-Ladung erfolgt
        /// </summary>
        public Parameter<double> ZyklusFull;

        /// <summary>
        /// Ladezeitraum [d] bei dem eine Equal-Ladung erfolgt
        /// </summary>
        public Parameter<double> ZyklusEqual;

        /// <summary>
        /// Zeitdauer einer Boostladung [s]
        /// </summary>
        public Parameter<double> TLadeBoost;

        /// <summary>
        /// Zeitdauer einer Full Ladung [s]
        /// </summary>
        public Parameter<double> TLadeFull;

        /// <summary>
        /// Zeitdauer einer Equal Ladung [s]
        /// </summary>
        public Parameter<double> TLadeEqual;

        #endregion

        #region Startwerte

        /// <summary>
        /// Minimaler Ladestand nach LA-Rule [%]
        /// </summary>
        public Parameter<double> SOCMin;

        /// <summary>
        /// Ladestand bei dem die Batterie gefloatet wird [%]
        /// </summary>
        public Parameter<double> SOCFloatStart;

        /// <summary>
        /// Ladestand einer Boost Ladung [%]
        /// </summary>
        public Parameter<double> SOCBoostStart;

        /// <summary>
        /// Ladestand am Ende eines Boostladezyklusses [%]
        /// </summary>
        public Parameter<double> SOCBoostEnd;

        /// <summary>
        /// Ladestand am Ende eines Fullladezyklusses [%]
        /// </summary>
        public Parameter<double> SOCFullEnd;

        /// <summary>
        /// Ladestand am Ende eines Equalizingladezyklusses [%]
        /// </summary>
        public Parameter<double> SOCEqualEnd;

        #endregion

        #region Parameter Batterieanordnung

        /// <summary>
        /// Anzahl der Batterien in Reihe
        /// </summary>
        public Parameter<double> AnzahlBatterienSeriell;

        /// <summary>
        /// Anzahl der parallelen Batteriestränge
        /// </summary>
        public Parameter<double> AnzahlBatterienParallel;

        #endregion

        #endregion

        #region Ports

        #region EDN

        /// <summary>
        /// Input ports follow. SOC and CBatt are read through OldValue, so decisions use the
        /// previous step's charge state, while U_pv, I_pv, P_load and U_grid must each hold a new
        /// value before phase 0 runs.
        /// </summary>
        public Port<double> SOC;
        /// <summary>
        /// Capacity value passed on to StromBeschraenkung, where it scales the requested charge
        /// power for the Boost, Full, Equal and Float states.
        /// </summary>
        public Port<double> CBatt;
        /// <summary>
        /// PV power is taken as U_pv times I_pv of the current step. For example, 400 V at 5 A
        /// gives 2000.
        /// </summary>
        public Port<double> U_pv;
        public Port<double> I_pv;
        /// <summary>
        /// Load power, compared with PV power to choose between the charging and discharging
        /// states.
        /// </summary>
        public Port<double> P_load;
        /// <summary>
        /// Output port. It carries the power requested from the battery after inverter efficiency
        /// has been applied, written once in phase 0 of each step.
        /// </summary>
        public Port<double> OutP_batt;
        /// <summary>
        /// Input port read in phase 1. A positive value is treated as charging and a negative value
        /// as discharging when flows are split.
        /// </summary>
        public Port<double> InP_batt;
        /// <summary>
        /// Divisor in the I_grid calculation, so a zero voltage gives a non-finite current.
        /// </summary>
        public Port<double> U_grid;
        /// <summary>
        /// Written in phase 1 as the negated sum of the grid-side flows divided by U_grid. Positive
        /// means net flow into the grid.
        /// </summary>
        public Port<double> I_grid;

        #endregion

        #region Energiefluss output Ports

        /// <summary>
        /// Output Port für die Energie [Ws=J], die vom Netz in die Last fließt
        /// </summary>
        public SumPort E_NetzZuLast;

        /// <summary>
        /// Output Port für die Energie [Ws=J], die vom Netz in die Batterie fließt
        /// </summary>
        public SumPort E_NetzZuBatterie;
        /// <summary>
        /// Each of these ports receives a non-negative or sign-adjusted power multiplied by
        /// info.StepSize in phase 1.
        /// </summary>
        public SumPort E_NetzZuPV;
        public SumPort E_BatterieZuLast;
        public SumPort E_BatterieZuNetz;
        public SumPort E_PVzuLast;
        public SumPort E_PVInBatterie;
        public SumPort E_PVInsNetz;
        /// <summary>
        /// Counts the PV energy that stays on site: PV into the battery plus the non-negative part
        /// of PV into the load.
        /// </summary>
        public SumPort E_PVEigenverbrauch;

        #endregion

        #endregion

        #region StateVariables

        /// <summary>
        /// Efficiency looked up from the spline in phase 0 and reused in phase 1 to convert
        /// InP_batt back to the AC side.
        /// </summary>
        public StateVariable<double> EtaACDC_Aktuell;
        /// <summary>
        /// Name of the current enum state, refreshed at the end of phase 1.
        /// </summary>
        public StateVariable<string> RegelzustandText;
        /// <summary>
        /// Integer form of the current control state. Phase 0 reads it as the previous state when
        /// computing flags, then overwrites it; phase 1 switches on the new value.
        /// </summary>
        public StateVariable<int> RegelzustandNum;
        /// <summary>
        /// Cleared by ResetLadezustand. Nothing in this class sets it to any other value.
        /// </summary>
        public StateVariable<double> SOCBeiSpannungsLadeEnde;
        /// <summary>
        /// Seconds spent in Boost, Full or Equal since the last reset. Phase 1 adds StepSize while
        /// in one of those states, and LadezyklusZeitAbgelaufen compares it with the cycle
        /// durations.
        /// </summary>
        public StateVariable<double> SummeLadeZeit;
        /// <summary>
        /// Simulation time in seconds at which the last Full cycle ended, set by ResetLadezustand
        /// and used by BeginnLadezyklus to count days since then.
        /// </summary>
        public StateVariable<double> FullEnde;
        /// <summary>
        /// Same role as FullEnde, but for the Equal cycle.
        /// </summary>
        public StateVariable<double> EqualizingEnde;

        #endregion StateVariables

        #region Klasseninterne Variablen

        #region Regelzustände Nummeriert (Num)

        /// <summary>
        /// The eight control states, stored as their integers in RegelzustandNum. Only Boost, Full
        /// and Equal count as charge cycles for IstLadeZustand and SummeLadeZeit.
        /// </summary>
        private enum RegelzustandNumeriert
        {
            EntladenMax = 0,
            EntladenNormal = 1,
            BulkLadenMax = 2,
            BulkLadenNormal = 3,
            Boost = 4,
            Float = 5,
            Full = 6,
            Equal = 7
        }

        #endregion Regelzustände Nummeriert

        /// <summary>
        /// Maps P/P_Nenn to AC/DC efficiency. It is built from PzuPnenn_x and EtaACDC_y in
        /// Initialise, so it is null before that.
        /// </summary>
        private Spline WechselrichterPnennWirkungsgradKennlinie;

        #endregion Klasseninterne Variablen

        #region Batteriesystemsteuerung Methoden

        /// <summary>
        /// Registers every parameter, port and state variable with this component. Several
        /// registered names differ from the field names: the SOC start and end values use "Anfang"
        /// and "Ende", and the efficiency arrays are registered as "x" and "y".
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Batteriesystemsteuerung(string name, SimulationInfo info)
            : base(name, info)
        {
            // Create Parameters
            P_entmax = new Parameter<double>(this, "P_entmax", PowerContext.Instance);
            P_ladmax = new Parameter<double>(this, "P_ladmax", PowerContext.Instance);
            P_Nenn = new Parameter<double>(this, "P_Nenn", PowerContext.Instance);
            PzuPnenn_x = new ParameterArray<double>(this, "x", Faktor0bis1.Instance);
            EtaACDC_y = new ParameterArray<double>(this, "y", Faktor0bis1.Instance);
            ZyklusFull = new Parameter<double>(this, "ZyklusFull", DayTime.Instance);
            ZyklusEqual = new Parameter<double>(this, "ZyklusEqual", DayTime.Instance);
            TLadeBoost = new Parameter<double>(this, "TLadeBoost", TimeContext.Instance);
            TLadeFull = new Parameter<double>(this, "TLadeFull", TimeContext.Instance);
            TLadeEqual = new Parameter<double>(this, "TLadeEqual", TimeContext.Instance);
            SOCMin = new Parameter<double>(this, "SOCMin", SOCContext.Instance);
            SOCFloatStart = new Parameter<double>(this, "SOCFloatAnfang", SOCContext.Instance);
            SOCBoostStart = new Parameter<double>(this, "SOCBoostAnfang", SOCContext.Instance);
            SOCBoostEnd = new Parameter<double>(this, "SOCBoostEnde", SOCContext.Instance);
            SOCFullEnd = new Parameter<double>(this, "SOCFullEnde", SOCContext.Instance);
            SOCEqualEnd = new Parameter<double>(this, "SOCEqualEnde", SOCContext.Instance);
            AnzahlBatterienSeriell = new Parameter<double>(this, "AnzahlBatterienSeriell", NumberOf.Instance);
            AnzahlBatterienParallel = new Parameter<double>(this, "AnzahlBatterienParallel", NumberOf.Instance);


            // Create Ports
            U_pv = new Port<double>(this, "U_pv", info, VoltageContext.Instance, PortClassification.ElectricalInput);
            I_pv = new Port<double>(this, "I_pv", info, CurrentContext.Instance, PortClassification.ElectricalInput);
            P_load = new Port<double>(this, "P_load", info, PowerContext.Instance, PortClassification.ElectricalInput);
            U_grid = new Port<double>(this, "U_grid", info, VoltageContext.Instance, PortClassification.ElectricalInput);
            SOC = new Port<double>(this, "SOC", info, SOCContext.Instance, PortClassification.ElectricalInput);
            CBatt = new Port<double>(this, "CBatt", info, Capacitance.Instance, PortClassification.ElectricalInput);
            InP_batt = new Port<double>(this, "InP_batt", info, PowerContext.Instance, PortClassification.ElectricalInput);
            OutP_batt = new Port<double>(this, "OutP_batt", info, PowerContext.Instance, PortClassification.ElectricalOutput);
            I_grid = new Port<double>(this, "I_grid", info, CurrentContext.Instance, PortClassification.ElectricalOutput);

            E_NetzZuLast = new SumPort(this, "E_NetzZuLast", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_NetzZuBatterie = new SumPort(this, "E_NetzZuBatterie", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_NetzZuPV = new SumPort(this, "E_NetzZuPV", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_BatterieZuLast = new SumPort(this, "E_BatterieZuLast", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_BatterieZuNetz = new SumPort(this, "E_BatterieZuNetz", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_PVzuLast = new SumPort(this, "E_PVzuLast", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_PVInBatterie = new SumPort(this, "E_PVInBatterie", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_PVInsNetz = new SumPort(this, "E_PVInsNetz", info, EnergyContext.Instance, PortClassification.ElectricalOutput);
            E_PVEigenverbrauch = new SumPort(this, "E_PVEigenverbrauch", info, EnergyContext.Instance, PortClassification.ElectricalOutput);


            // Create State Variables
            EtaACDC_Aktuell = new StateVariable<double>(this, "EtaACDC_Aktuell", info);
            RegelzustandText = new StateVariable<string>(this, "Regelzustand", info);
            RegelzustandNum = new StateVariable<int>(this, "RegelzustandNumeriert", info);
            SOCBeiSpannungsLadeEnde = new StateVariable<double>(this, "SOCBeiSpannungsLadeEnde", info);
            SummeLadeZeit = new StateVariable<double>(this, "SummeLadeZeit", info);
            FullEnde = new StateVariable<double>(this, "FullEnde", info);
            EqualizingEnde = new StateVariable<double>(this, "EqualizingEnde", info);

        }

        /// <summary>
        /// Runs before stepping so the spline exists when phase 0 first reads it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();

            // The x and y arrays are paired by index, so they are expected to have matching
            // lengths.
            WechselrichterPnennWirkungsgradKennlinie = new Spline(PzuPnenn_x.Value, EtaACDC_y.Value);
        }

        /// <summary>
        /// Performs one step in two calls. Phase 0 decides the state and battery request and
        /// returns Incomplete. Phase 1 needs the battery's answer on InP_batt, books the energy
        /// flows and returns Resolved. Either phase returns NotReady while its inputs are missing,
        /// and loop keeps its value across those calls.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Checked in both phases, because the flags below are recomputed on every call even
            // though only phase 0 uses most of them.
            if (!U_pv.NewValueAvailable || !I_pv.NewValueAvailable || !P_load.NewValueAvailable || !U_grid.NewValueAvailable)
                return SimulationStatus.NotReady;

            // Determine the power to charge(+)/discharge(-) the battery.
            double InP_load = P_load.NewValue;
            // A negative product is possible and is handled in phase 1's default branch.
            double InP_pv = U_pv.NewValue * I_pv.NewValue;

            // These flags describe the previous state, since RegelzustandNum still holds the last
            // decision at this point.
            var RLam0 = IstLadeZustand((RegelzustandNumeriert)RegelzustandNum.Value);
            var RLam6 = RegelzustandNum.Value == (int)RegelzustandNumeriert.Full;
            var RLam5 = RegelzustandNum.Value == (int)RegelzustandNumeriert.Float;
            var RLam4 = RegelzustandNum.Value == (int)RegelzustandNumeriert.Boost;
            // RLam1 compares SOC with SOCBoostStart. RLam2 and RLam3 test whether enough days have
            // passed since the last Full or Equal cycle ended.
            var RLam1 = BeginnLadezyklus(RegelzustandNumeriert.Boost, SOC.OldValue);
            var RLam2 = BeginnLadezyklus(RegelzustandNumeriert.Full, SOC.OldValue);
            var RLam3 = BeginnLadezyklus(RegelzustandNumeriert.Equal, SOC.OldValue);
            // Each of these is true once SummeLadeZeit reaches the duration configured for that
            // cycle.
            var RLam4_1 = LadezyklusZeitAbgelaufen(RegelzustandNumeriert.Boost);
            var RLam6_1 = LadezyklusZeitAbgelaufen(RegelzustandNumeriert.Full);
            var RLam7_1 = LadezyklusZeitAbgelaufen(RegelzustandNumeriert.Equal);
            bool RLam5_CC = false; // false bedeutet ungeregelter Wert für RLam5_CC
            // Ex2 and Ex3 are evaluated together with Ex1 to decide whether charging is possible.
            // Ex4 and Ex5 check whether the surplus or deficit stays within the limits. For
            // example, with PV 3000, load 1000 and P_ladmax 1500, Ex4 is false because the surplus
            // of 2000 is not below 1500.
            bool Ex1 = InP_pv > 0;
            bool Ex2 = InP_pv > InP_load;
            bool Ex3 = SOC.OldValue >= SOCFloatStart.Value;
            bool Ex4 = InP_pv - InP_load < P_ladmax.Value;
            bool Ex5 = InP_load - InP_pv < P_entmax.Value;

            // loop is 0 on the first call of a step and 1 after phase 0 has finished.
            switch (loop)
            {
                case 0:
                    // Bestimmung welcher Regelzustand in der aktuellen Iteration isnt
                    RegelzustandNum.Value = (int)BestimmeAktuellenRegelzustand(RLam0, RLam4, RLam6, RLam5, RLam1, RLam2, RLam3, RLam4_1, RLam6_1, RLam7_1, RLam5_CC, Ex1, Ex2, Ex3, Ex4, Ex5);

                    // Bestimmung der Leistung die in die Batterie rein/raus geht. (P_t+plus/P_t+minus)
                    double P_t = 0;
                    // P_t is the battery-side request: positive to charge, negative to discharge.
                    // Both Normal states pass the PV surplus or deficit through, both Max states
                    // use the fixed limits, and the cycle and Float states get a value from
                    // StromBeschraenkung.
                    switch (RegelzustandNum.Value)
                    {
                        case (int)RegelzustandNumeriert.BulkLadenNormal:
                            P_t = InP_pv - InP_load;
                            break;
                        case (int)RegelzustandNumeriert.BulkLadenMax:
                            P_t = P_ladmax.Value;
                            break;
                        case (int)RegelzustandNumeriert.EntladenNormal:
                            P_t = InP_pv - InP_load;
                            break;
                        case (int)RegelzustandNumeriert.EntladenMax:
                            P_t = -P_entmax.Value;
                            break;
                        case (int)RegelzustandNumeriert.Boost:
                            P_t = StromBeschraenkung(RegelzustandNumeriert.Boost, CBatt.OldValue, SOC.OldValue, AnzahlBatterienSeriell.Value, AnzahlBatterienParallel.Value, P_ladmax.Value);
                            break;
                        case (int)RegelzustandNumeriert.Full:
                            P_t = StromBeschraenkung(RegelzustandNumeriert.Full, CBatt.OldValue, SOC.OldValue, AnzahlBatterienSeriell.Value, AnzahlBatterienParallel.Value, P_ladmax.Value);
                            break;
                        case (int)RegelzustandNumeriert.Equal:
                            P_t = StromBeschraenkung(RegelzustandNumeriert.Equal, CBatt.OldValue, SOC.OldValue, AnzahlBatterienSeriell.Value, AnzahlBatterienParallel.Value, P_ladmax.Value);
                            break;
                        case (int)RegelzustandNumeriert.Float:
                            P_t = StromBeschraenkung(RegelzustandNumeriert.Float, CBatt.OldValue, SOC.OldValue, AnzahlBatterienSeriell.Value, AnzahlBatterienParallel.Value, P_ladmax.Value);
                            break;
                        default:
                            // Reached only if RegelzustandNum holds an integer outside the eight
                            // enum values.
                            throw new ArgumentOutOfRangeException();
                    }
                    // The efficiency is looked up at the load ratio. For example, P_t of -500 with
                    // P_Nenn 2000 looks up x = 0.25, and the same efficiency serves both
                    // directions.
                    EtaACDC_Aktuell.Value = WechselrichterPnennWirkungsgradKennlinie.GetY(Math.Abs(P_t) / P_Nenn.Value);

                    // Charging requests are reduced by the inverter loss and discharge requests
                    // are increased. With an efficiency of 0.95, P_t 1000 becomes 950 and P_t
                    // -1000 becomes about -1052.6. A P_t of 0 takes the division branch and gives
                    // 0 for any non-zero efficiency.
                    if (P_t > 0)
                        OutP_batt.NewValue = P_t * EtaACDC_Aktuell.Value;
                    else
                        OutP_batt.NewValue = P_t / EtaACDC_Aktuell.Value;
                    // Advancing loop makes the next call in this step enter phase 1. The state and
                    // OutP_batt are already fixed at that point.
                    loop++;
                    return SimulationStatus.Incomplete;

                case 1:
                    //Berechnung der Energie die vom Netz in die Last geht. Die vom Netz in die Batterie geht, die von der PV in die Batterie geht, von der PV ins Netz geht, etc.
                    // Eintragen der berechneten Energien in die OutPorts
                    if (!InP_batt.NewValueAvailable)
                        return SimulationStatus.NotReady;

                    // InP_batt converted back to the AC side, the reverse of the step in phase 0.
                    // For example, 950 divided by 0.95 gives 1000 while charging, and -1052.6
                    // multiplied by 0.95 gives about -1000 while discharging.
                    double InP_Batteriewirkungsgrad_Laden;

                    if (InP_batt.NewValue > 0)
                        InP_Batteriewirkungsgrad_Laden = InP_batt.NewValue / EtaACDC_Aktuell.Value;
                    else
                        InP_Batteriewirkungsgrad_Laden = InP_batt.NewValue * EtaACDC_Aktuell.Value;

                    // Sign rule: P_PVInNetz is negative when PV feeds the grid, and P_NetzInLast
                    // is negative when battery power goes past the load into the grid.
                    double P_BatterieInLast = 0;
                    double P_NetzInBatterie = 0;
                    double P_NetzInLast = 0;
                    double P_NetzInPV = 0;
                    double P_PVInBatterie = 0;
                    double P_PVInNetz = 0;
                    double P_PVInLast = 0;

                    switch (RegelzustandNum.Value)
                    {
                        case (int)RegelzustandNumeriert.BulkLadenNormal:
                            P_PVInBatterie = InP_Batteriewirkungsgrad_Laden;
                            // Charge beyond the PV surplus is moved to the grid. For example, with
                            // PV 3000, load 1000 and charge 1500, P_PVInNetz is -500, meaning 500
                            // exported. With a charge of 2200 it would be +200, which becomes
                            // P_NetzInBatterie while PV export drops to 0.
                            P_PVInNetz = InP_Batteriewirkungsgrad_Laden - (InP_pv - InP_load);
                            if (P_PVInNetz > 0)
                            {
                                P_NetzInBatterie = P_PVInNetz;
                                P_PVInNetz = 0;
                            }
                            P_PVInLast = InP_load;
                            break;

                        case (int)RegelzustandNumeriert.BulkLadenMax:
                            P_PVInBatterie = InP_Batteriewirkungsgrad_Laden;
                            // The same surplus-minus-charge formula without moving anything to the
                            // grid. If the capped charge exceeds the surplus, P_PVInNetz stays
                            // positive.
                            P_PVInNetz = -(InP_pv - InP_load - InP_Batteriewirkungsgrad_Laden);
                            P_PVInLast = InP_load;
                            break;

                        case (int)RegelzustandNumeriert.EntladenNormal:
                            P_BatterieInLast = InP_Batteriewirkungsgrad_Laden;
                            // Battery power is negative here, so the grid covers load minus PV
                            // minus discharge. For example, PV 500, load 2000 and battery -1200
                            // give P_NetzInLast of 300.
                            P_NetzInLast = InP_Batteriewirkungsgrad_Laden - (InP_pv - InP_load);
                            P_PVInLast = InP_pv;
                            if (P_PVInLast < 0)
                                P_PVInLast = 0;
                            break;

                        case (int)RegelzustandNumeriert.EntladenMax:
                            P_BatterieInLast = InP_Batteriewirkungsgrad_Laden;
                            // Algebraically the same grid share as in EntladenNormal, but
                            // P_PVInLast is not clamped at zero. A negative PV value therefore
                            // becomes P_NetzInPV further down.
                            P_NetzInLast = InP_load + InP_Batteriewirkungsgrad_Laden - InP_pv;
                            P_PVInLast = InP_pv;
                            break;

                        // Boost, Full, Equal and Float. PV first covers the battery, then the
                        // load, and any rest is exported. For example, PV 3000, charge 1000 and
                        // load 1500 give PV to battery 1000, PV to load 1500 and P_PVInNetz of
                        // -500.
                        default:
                            if (InP_pv < 0)
                            {
                                // With negative PV power the grid supplies the load, the PV
                                // consumption and all of the battery charge.
                                P_NetzInLast = InP_load - InP_pv;
                                P_NetzInBatterie = InP_Batteriewirkungsgrad_Laden;
                            }
                            else
                            {
                                P_PVInBatterie = Math.Min(InP_Batteriewirkungsgrad_Laden, InP_pv);
                                P_NetzInBatterie = InP_Batteriewirkungsgrad_Laden - P_PVInBatterie;
                                double P_PVRest = InP_pv - P_PVInBatterie;
                                P_PVInLast = Math.Min(InP_load, P_PVRest);
                                P_NetzInLast = InP_load - P_PVInLast;
                                P_PVInNetz = -(P_PVRest - P_PVInLast);
                            }
                            break;
                    }
                    // Each power is multiplied by info.StepSize to give the energy for this step.
                    // Negative parts are routed to their own ports rather than reducing the
                    // positive ones.
                    E_NetzZuLast.NewValue = Math.Max(0, P_NetzInLast) * info.StepSize;
                    // Discharge power is negative, so negating it gives a positive energy from
                    // battery to load.
                    E_BatterieZuLast.NewValue = -P_BatterieInLast * info.StepSize;
                    // A negative grid-to-load value means the battery delivered more than the load
                    // needed, and that excess is booked as battery to grid.
                    double P_BatterieInNetz = -Math.Min(0, P_NetzInLast);
                    E_BatterieZuNetz.NewValue = P_BatterieInNetz * info.StepSize;
                    E_PVzuLast.NewValue = Math.Max(0, P_PVInLast) * info.StepSize;
                    // This must be set before I_grid is computed, because it is part of that sum.
                    P_NetzInPV = -Math.Min(0, P_PVInLast);
                    E_NetzZuPV.NewValue = P_NetzInPV * info.StepSize;
                    E_PVInBatterie.NewValue = P_PVInBatterie * info.StepSize;
                    E_PVInsNetz.NewValue = Math.Max(0, -P_PVInNetz) * info.StepSize;
                    E_NetzZuBatterie.NewValue = P_NetzInBatterie * info.StepSize;
                    E_PVEigenverbrauch.NewValue = (P_PVInBatterie + Math.Max(0, P_PVInLast)) * info.StepSize;
                    // Export makes the summed grid flows negative, so the negation gives a
                    // positive current. For example, P_PVInNetz of -500 with every other term 0
                    // and U_grid 230 gives about 2.17.
                    I_grid.NewValue = ((-1) * (P_PVInNetz + P_NetzInLast + P_NetzInBatterie + P_NetzInPV)) / U_grid.NewValue;

                    RegelzustandText.Value = ((RegelzustandNumeriert) RegelzustandNum.Value).ToString();

                    // Only charge-cycle steps count toward the duration, so a Float or Bulk step
                    // leaves SummeLadeZeit unchanged.
                    if (IstLadeZustand((RegelzustandNumeriert)RegelzustandNum.Value))
                        SummeLadeZeit.Value = SummeLadeZeit.Value + info.StepSize;

                    // Resetting loop makes the next time step start again with phase 0.
                    loop = 0;
                    return SimulationStatus.Resolved;
            }
            return SimulationStatus.Resolved;
        }
    
        #endregion Batteriesystemsteuerung Methoden

        #region Fuktionen zur Systemsteuerung

        /// <summary>
        /// Bestimmung welcher Regelzustand in der aktuellen Iteration isnt
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private RegelzustandNumeriert BestimmeAktuellenRegelzustand(bool RLam0, bool RLam4, bool RLam6, bool RLam5,
            bool RLam1, bool RLam2, bool RLam3, bool RLam4_1, bool RLam6_1, bool RLam7_1, bool RLam5_CC, bool Ex1, bool Ex2, bool Ex3, bool Ex4, bool Ex5)
        {
            // A running charge cycle has priority. Boost can be overtaken by a due Full or Equal
            // cycle, and Full by a due Equal cycle. Each cycle otherwise continues until its time
            // runs out, and is then reset before the PV and load rules below are applied.
            if (RLam0) // Wenn im letzten Regelzustand geladen wurde
            {
                if (RLam4) // Wenn im letzten Regelzustand Boostladung war
                {
                    if (RLam2)
                        return RegelzustandNumeriert.Full;
                    if (RLam3)
                        return RegelzustandNumeriert.Equal;
                    if (!RLam4_1)
                        return RegelzustandNumeriert.Boost;
                    // The reset is a side effect of choosing the state, so it happens during phase
                    // 0 before any flows are booked.
                    ResetLadezustand(RegelzustandNumeriert.Boost);
                }
                else if (RLam6) // Wenn im letzten Regelzustand Fullladung war
                {
                    if (RLam3)
                        return RegelzustandNumeriert.Equal;
                    if (!RLam6_1)
                        return RegelzustandNumeriert.Full;
                    ResetLadezustand(RegelzustandNumeriert.Full);
                }
                else // Equalladung
                {
                    if (!RLam7_1)
                        return RegelzustandNumeriert.Equal;
                    ResetLadezustand(RegelzustandNumeriert.Equal);
                }
            }

            if (Ex1 && Ex2) // Wenn PV-Leistung vorhanden ist und die Last übersteigt
            {
                if (Ex3) // Wenn SOC mindestens dem SOCfloat_start Wert entspricht
                    return RegelzustandNumeriert.Float;

                // With RLam5_CC false, this test depends only on RLam5, so a Float state is kept
                // while PV exceeds the load.
                if (RLam5 && !RLam5_CC) // Wenn im letzten Regelzustand Float war, springe wieder in den Floatbetrieb zurück
                    return RegelzustandNumeriert.Float;

                // RLam1 starts Boost only when PV exceeds the load and neither Float rule applied.
                if (RLam1)
                    return RegelzustandNumeriert.Boost;

                if (Ex4) // Wenn Pinput - Pload < Pladmax
                    return RegelzustandNumeriert.BulkLadenNormal;
                else
                    return RegelzustandNumeriert.BulkLadenMax;
            }

            // Reached when PV is 0 or less, or does not exceed the load, or after a finished cycle
            // falls through.
            if (Ex5) // Wenn Pload - Pinput < Pentmax
                return RegelzustandNumeriert.EntladenNormal;
            else
                return RegelzustandNumeriert.EntladenMax;
        }

        /// <summary>
        /// Bestimmung ob der Regelzustand, ein Ladezustand ist.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool IstLadeZustand(RegelzustandNumeriert RZ)
        {
            // Float is excluded, so Float neither advances SummeLadeZeit nor takes the
            // cycle-priority path.
            return RZ == RegelzustandNumeriert.Boost || RZ == RegelzustandNumeriert.Full || RZ == RegelzustandNumeriert.Equal;
        }

        /// <summary>
        /// Bestimmung des Stroms, der durch die Batterie zu und genommen wird.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double StromBeschraenkung(RegelzustandNumeriert Ladezstd, double CBat, double SOChigh_zyk, double ANseriell, double ANparallel, double PBS_max)
        {
            // The Float case caps SOC*0.03*CBat*ANparallel at PBS_max before dividing by StepSize
            // and scaling. For example, SOC 0.9, CBat 100 and 2 strings give 5.4; with StepSize
            // 60, 2.3 and 4 in series the result is about 0.828.
            double p_Cbatterie = 2.30000;

            if (Ladezstd == RegelzustandNumeriert.Float)
                return Math.Min(PBS_max, SOChigh_zyk * 0.03 * CBat * ANparallel) / info.StepSize * p_Cbatterie * ANseriell;
            // The constants below give an exponential charge curve. stime is the cycle duration
            // converted from seconds to hours. For any state not listed in the switch, the
            // defaults 0.7 and 0 would apply.
            double sLn2 = 0.693147181;
            double sTau = 1.0;
            double dB_Ende = 0.7;
            double stime = 0.0;
            p_Cbatterie = 2.45000;

            double TdLBoost = TLadeBoost.Value;
            double TdLFull = TLadeFull.Value;
            double TdLEqual = TLadeEqual.Value;

            switch (Ladezstd)
            {
                case RegelzustandNumeriert.Boost:
                    dB_Ende = SOCBoostEnd.Value;
                    stime = TdLBoost / 3600.0;
                    break;
                case RegelzustandNumeriert.Full:
                    dB_Ende = SOCFullEnd.Value;
                    stime = TdLFull / 3600.0;
                    break;
                case RegelzustandNumeriert.Equal:
                    dB_Ende = SOCEqualEnd.Value;
                    stime = TdLEqual / 3600.0;
                    break;
            }

            // The denominator is negative for any stime above 0, so a target above SOC makes this
            // value negative. For example, target 0.95, SOC 0.85, CBat 100, one string and stime 1
            // give 6.93 / -0.5 = -13.86. A stime of 0 makes the denominator zero and the result
            // non-finite.
            double dAh_aus_LS = ((dB_Ende - SOChigh_zyk) * CBat * ANparallel * sLn2) / (sTau * (Math.Exp(-sLn2 / sTau * stime) - 1.0));
            double dAh_aus_Tau_LS = 0.0;
            // dAh_aus_Tau_LS is 0, so the exponential factor is 1. Continuing the example, 13.86
            // times 2.45 times 4 in series gives about 135.8, which is then capped at PBS_max.
            return Math.Min(PBS_max, -dAh_aus_LS * Math.Exp(-dAh_aus_Tau_LS * sLn2 / sTau) * p_Cbatterie * ANseriell);
        }

        /// <summary>
        /// Bestimmung von dem anfang eines Ladezyklus-Anfangs
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool BeginnLadezyklus(RegelzustandNumeriert Ladezstd, double SOC_old)
        {
            // Boost and Float compare the previous SOC with their start threshold. Full and Equal
            // compare days elapsed with their cycle lengths. For example, if FullEnde is 0 and the
            // time is 864000 s, that is 10 days, which is due when ZyklusFull is below 10.
            switch (Ladezstd)
            {
                case RegelzustandNumeriert.Boost:
                    return SOC_old > SOCBoostStart.Value;
                case RegelzustandNumeriert.Full:
                    return (info.SimulationTime - FullEnde.Value) / (TimeSpan.FromDays(1).TotalSeconds) > ZyklusFull.Value;
                case RegelzustandNumeriert.Equal:
                    return (info.SimulationTime - EqualizingEnde.Value) / (TimeSpan.FromDays(1).TotalSeconds) > ZyklusEqual.Value;
                case RegelzustandNumeriert.Float:
                    return SOC_old > SOCFloatStart.Value;
            }
            // Any other state never starts a cycle.
            return false;
        }

        /// <summary>
        /// Bestimmung ob die Ladezyklus-Zeit abgelaufen ist (Voll-/Equal-Ladebetrieb-Stopp)
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool LadezyklusZeitAbgelaufen(RegelzustandNumeriert Ladezstd)
        {
            // All three cycles share the single SummeLadeZeit counter, which holds correctly
            // because only one cycle runs at a time and a reset clears the counter.
            switch (Ladezstd)
            {
                case RegelzustandNumeriert.Boost:
                    return SummeLadeZeit.Value >= TLadeBoost.Value;
                case RegelzustandNumeriert.Full:
                    return SummeLadeZeit.Value >= TLadeFull.Value;
                case RegelzustandNumeriert.Equal:
                    return SummeLadeZeit.Value >= TLadeEqual.Value;
            }
            // Any state without a duration, such as Float, never reports expiry.
            return false;
        }

        /// <summary>
        /// Resetten der Ladezeit, Laden am Spannungsgrenze und Endlaufzeit
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void ResetLadezustand(RegelzustandNumeriert Ladezstd)
        {
            // A Boost cycle only clears the shared counters. Full and Equal also stamp the current
            // time so BeginnLadezyklus measures the next interval from now.
            switch (Ladezstd)
            {
                case RegelzustandNumeriert.Boost:
                    break;
                case RegelzustandNumeriert.Full:
                    FullEnde.Value = info.SimulationTime;
                    break;
                case RegelzustandNumeriert.Equal:
                    EqualizingEnde.Value = info.SimulationTime;
                    break;
            }
            // Clearing the counter here lets the next cycle start timing from zero.
            SummeLadeZeit.Value = 0;
            SOCBeiSpannungsLadeEnde.Value = 0;
        }

        #endregion
    }
}
