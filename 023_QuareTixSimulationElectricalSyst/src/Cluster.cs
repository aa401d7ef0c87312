/*
 * Simulates a cluster of battery inverters that either discharges the battery to meet a requested
 * cluster current or charges it through a staged charging strategy. Each time step runs in two
 * passes selected by loop. Pass 0 reads the requested current and the cluster voltage, advances
 * the charging state machine, and applies the battery-saving standby stages or the inverter
 * overload limits. It then converts between cluster and battery current through an efficiency
 * spline and writes the current and strategy outputs. Pass 1 takes the new state of charge from
 * InSOC and forwards it, while state variables carry strategy, charge-time counters and overload
 * timers between steps; Initialise must run first because it builds the spline, both SOC
 * controllers and the charge-voltage table.
 */
using System;

using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems {

    /// <summary>Battery inverter cluster with charging strategy (boost, full, equalizing, float), overload handling of the
    /// inverters and battery saving standby stages depending on the state of charge.</summary>
    public class Cluster : Component
    {
        #region Parameter & Impltementation
        /// <summary>
        /// Efficiency values of the curve, paired index by index with Auslastung_x as x values when
        /// Initialise builds wirkungsgradKennlinie.
        /// </summary>
        public QuareTix.Simulation.ParameterArray<double> WK_y;
        /// <summary>
        /// Per-inverter load ratios (current divided by AnzahlWR and Imax) at which WK_y is given;
        /// the spline is evaluated at such ratios.
        /// </summary>
        public QuareTix.Simulation.ParameterArray<double> Auslastung_x;
        /// <summary>
        /// Power drawn in either battery-saving standby stage; PruefeBatterieschonbetrieb divides
        /// it by the voltage it receives to get a standby current.
        /// </summary>
        public Parameter<double> P_StandBy;
        /// <summary>
        /// Power drawn in normal operation, turned into a current the same way when no standby
        /// stage is active.
        /// </summary>
        public Parameter<double> P_OhneLast;
        /// <summary>
        /// Number of inverters; cluster currents are divided by it for per-inverter values and
        /// per-inverter results are multiplied by it for cluster totals.
        /// </summary>
        public Parameter<double> AnzahlWR;
        /// <summary>
        /// Continuous current limit of one inverter, and the denominator of every load ratio fed to
        /// the efficiency curve.
        /// </summary>
        public Parameter<double> Imax;
        /// <summary>
        /// Per-inverter current allowed during an overload, which BerechneEntladen grants only
        /// while less than 1800 s have passed since UeberlastTrigger.
        /// </summary>
        public Parameter<double> Imax30;
        /// <summary>
        /// Recovery time in minutes; the inverter stays capped at Imax until (Erholungszeit + 30) *
        /// 60 seconds after the overload began.
        /// </summary>
        public Parameter<double> Erholungszeit;
        /// <summary>
        /// The T1/T2 pairs of both stages are handed to the SOC controllers by Initialise,
        /// reordered so the smaller time comes first.
        /// </summary>
        public Parameter<int> T1Stufe1;
        public Parameter<int> T2Stufe1;
        public Parameter<int> T1Stufe2;
        public Parameter<int> T2Stufe2;
        /// <summary>
        /// Stages 1 and 2 feed the SOC controllers together with a 0.05 margin; at or below stage 3
        /// PruefeBatterieschonbetrieb sets the stage to Aus with zero standby current.
        /// </summary>
        public Parameter<double> SOCStufe1;
        public Parameter<double> SOCStufe2;
        public Parameter<double> SOCStufe3;
        /// <summary>
        /// With a generator, a non-negative demand during a Uo charging phase keeps charging
        /// instead of switching to discharge.
        /// </summary>
        public Parameter<bool> GeneratorVorhanden;
        /// <summary>
        /// Gain that scales the SOC gap, or the previous SOC in Float, into a charge current in
        /// BerechneLadestrom.
        /// </summary>
        public Parameter<double> KpBatterie;
        /// <summary>
        /// Maximum charge current per inverter; BerechneLaden clamps the battery current at
        /// ILadeMax * AnzahlWR.
        /// </summary>
        public Parameter<double> ILadeMax;
        /// <summary>
        /// Charge-time limits for Boost, Full and Equalizing; compared with SummeLadeZeit, which
        /// grows by StepSize, and divided by 3600 as time constants in BerechneLadestrom.
        /// </summary>
        public Parameter<double> TLade1;
        public Parameter<double> TLade2;
        public Parameter<double> TLade3;
        /// <summary>
        /// Days that must pass after the last completed Full or Equalizing phase before
        /// IstStrategieFreigegeben enables it again.
        /// </summary>
        public Parameter<double> Zyklus2;
        public Parameter<double> Zyklus3;
        /// <summary>
        /// Target voltages stored in ladeSpannungen by strategy; BerechneLadestrom returns 0 when
        /// the battery voltage exceeds 1.5 times the target.
        /// </summary>
        public Parameter<double> ULade1;
        public Parameter<double> ULade2;
        public Parameter<double> ULade3;
        public Parameter<double> ULadeFloat;
        /// <summary>
        /// Efficiency as a function of per-inverter load ratio, built in Initialise from
        /// Auslastung_x and WK_y.
        /// </summary>
        Spline wirkungsgradKennlinie;
        /// <summary>
        /// Controllers for standby stages 1 and 2; PruefeBatterieschonbetrieb asks stage 2 before
        /// stage 1.
        /// </summary>
        SOC_Steuerung socSteuerungStufe1;
        SOC_Steuerung socSteuerungStufe2;
        /// <summary>
        /// Simulation time of the last two-hourly check while in standby stage 2.
        /// </summary>
        public StateVariable<double> Stufe2LastCheck;
        /// <summary>
        /// Simulation time at which the current overload began; the 1800 s overload window and the
        /// recovery window are both measured from it.
        /// </summary>
        public StateVariable<double> UeberlastTrigger;
        /// <summary>
        /// Charge voltage per strategy, indexed by the integer value of Ladestrategie and sized 5
        /// in Initialise.
        /// </summary>
        double[] ladeSpannungen;
        double ladeStartZeit;
        /// <summary>
        /// Current charging strategy held as the integer value of Ladestrategie.
        /// </summary>
        public StateVariable<int> ladestrategie;
        /// <summary>
        /// Overload state of the inverters (Abschalten, Überlast, Max) as an integer of
        /// BattWRBetrieb_Typ.
        /// </summary>
        public StateVariable<int> BattWRBetrieb;
        /// <summary>
        /// Battery-saving stage as an integer of Battschonbetrieb_Typ; only in AusStandBy does
        /// SimulateTimeStep charge or discharge.
        /// </summary>
        public StateVariable<int> Battschonbetrieb;
        /// <summary>
        /// Updated only in pass 1, so during pass 0 it holds the SOC of the previous step.
        /// </summary>
        public StateVariable<double> SOC;
        /// <summary>
        /// Seconds counted in the current Uo phase: grows by StepSize on each charging step outside
        /// Float, is halved after an interruption with more than 0.01 SOC drop, and is reset by
        /// BeendeLadephase.
        /// </summary>
        public StateVariable<double> SummeLadeZeit;
        /// <summary>
        /// SOC recorded while discharge interrupts a Full or Equalizing phase, so
        /// AktualisiereLadestrategie can detect a later drop of more than 0.01.
        /// </summary>
        public StateVariable<double> SOCBeiSpannungsLadeEnde;
        /// <summary>
        /// Simulation times at which the last Full and Equalizing phases ended; their Zyklus2 and
        /// Zyklus3 waiting periods start there.
        /// </summary>
        public StateVariable<double> FullEnde;
        public StateVariable<double> EqualizingEnde;
        /// <summary>
        /// SOC lost while discharging since the last phase end; Float is left once it reaches 0.3.
        /// </summary>
        public StateVariable<double> KumulierteEntladungbeiFloat;
        /// <summary>
        /// Set on each discharge step and read and cleared at the start of the next
        /// AktualisiereLadestrategie call, which thereby knows the previous step discharged.
        /// </summary>
        public StateVariable<bool> SwitchedToEntladen;
        /// <summary>
        /// Set once SOC has fallen more than 0.01 below SOCBeiSpannungsLadeEnde; consumed when a Uo
        /// phase resumes.
        /// </summary>
        public StateVariable<bool> EntladungNachU0UnterbrechungMehrAls1Prozent;
        public NoticeStateVariable Meldungen;
        public NoticeStateVariable LadestrategieLogger;
        #endregion 

        /// <summary>Constructor. Creates and initializes the properties of the component.</summary>
        /// <param name="name">Name of the component.</param>
        /// <param name="info">Configuration for the current simulation.</param>
        public Cluster(String name, SimulationInfo info) : base(name, info)
        {
            // Each port is tagged with the physical quantity it carries and whether it is an input
            // or an output.
            InUbatt = new Port<double>(this, "InUbatt", info, VoltageContext.Instance, PortClassification.Input); 
            InIcluster_soll = new Port<double>(this, "InIcluster_soll", info, CurrentContext.Instance, PortClassification.Input);
            InSOC = new Port<double>(this, "InSOC", info, SOCContext.Instance, PortClassification.Input);
            InUcluster = new Port<double>(this, "InUcluster", info, VoltageContext.Instance, PortClassification.Input);
            ILade_soll = new Port<double>(this, "ILade_soll", info, CurrentContext.Instance, PortClassification.Input);

            OutIbatt = new Port<double>(this, "OutIbatt", info, CurrentContext.Instance, PortClassification.Output); 
            OutIcluster_ist = new Port<double>(this, "OutIcluster_ist", info, CurrentContext.Instance, PortClassification.Output);
            OutSOC = new Port<double>(this, "OutSOC", info, SOCContext.Instance, PortClassification.Output);
            OutLoadStrategy = new Port<int>(this, "OutLoadStrategy", info, YesNo.Instance, PortClassification.Output);

            ladestrategie = new StateVariable<int>(this, "_ladestrategie", info);
            BattWRBetrieb = new StateVariable<int>(this, "_BattWRBetrieb", info);
            Battschonbetrieb = new StateVariable<int>(this, "_Battschonbetrieb", info);
            Meldungen = new NoticeStateVariable(this, "Meldungen", info, NoticeContext.Instance);
            LadestrategieLogger = new NoticeStateVariable(this, "_ladestrategieLogger", info, NoticeContext.Instance);
            SOC = new StateVariable<double>(this, "_SOC", info);
            UeberlastTrigger = new StateVariable<double>(this, "_UeberlastTrigger", info);
            Stufe2LastCheck = new StateVariable<double>(this, "_Stufe2LastCheck", info);
            SummeLadeZeit = new StateVariable<double>(this, "_SummeLadeZeit", info);
            SOCBeiSpannungsLadeEnde = new StateVariable<double>(this, "_SOCBeiSpannungsLadeEnde", info);
            FullEnde = new StateVariable<double>(this, "_FullEnde", info);
            EqualizingEnde = new StateVariable<double>(this, "_EqualizingEnde", info);
            KumulierteEntladungbeiFloat = new StateVariable<double>(this, "_KumulierteEntladungbeiFloat", info);
            SwitchedToEntladen = new StateVariable<bool>(this, "_SwitchedToEntladen", info);
            EntladungNachU0UnterbrechungMehrAls1Prozent = new StateVariable<bool>(this,
                "_EntladungNachU0UnterbrechungMehrAls1Prozent", info);

            WK_y = new ParameterArray<double>(this, "WK_y", Faktor0bis1.Instance);
            Auslastung_x = new ParameterArray<double>(this, "Auslastung_x", Faktor0bis1.Instance);
            AnzahlWR = new Parameter<double>(this, "AnzahlWR", NumberOf.Instance);
            Imax = new Parameter<double>(this, "Imax", CurrentContext.Instance);
            Imax30 = new Parameter<double>(this, "Imax30", CurrentContext.Instance);
            Erholungszeit = new Parameter<double>(this, "Erholungszeit", MinuteTime.Instance);
            P_StandBy = new Parameter<double>(this, "P_StandBy", PowerContext.Instance);
            P_OhneLast = new Parameter<double>(this, "P_OhneLast", PowerContext.Instance);
            T1Stufe1 = new Parameter<int>(this, "T1Stufe1", TimeContext.Instance);
            T2Stufe1 = new Parameter<int>(this, "T2Stufe1", TimeContext.Instance);
            T1Stufe2 = new Parameter<int>(this, "T1Stufe2", TimeContext.Instance);
            T2Stufe2 = new Parameter<int>(this, "T2Stufe2", TimeContext.Instance);
            SOCStufe1 = new Parameter<double>(this, "SOCStufe1", Faktor0bis1.Instance);
            SOCStufe2 = new Parameter<double>(this, "SOCStufe2", Faktor0bis1.Instance);
            SOCStufe3 = new Parameter<double>(this, "SOCStufe3", Faktor0bis1.Instance);
            GeneratorVorhanden = new Parameter<bool>(this, "GeneratorVorhanden", YesNoDefaultYes.Instance);
            ILadeMax = new Parameter<double>(this, "ILadeMax", CurrentContext.Instance);
            TLade1 = new Parameter<double>(this, "TLade1", TimeContext.Instance);
            TLade2 = new Parameter<double>(this, "TLade2", TimeContext.Instance);
            TLade3 = new Parameter<double>(this, "TLade3", TimeContext.Instance);
            ULade1 = new Parameter<double>(this, "ULade1", VoltageContext.Instance);
            ULade2 = new Parameter<double>(this, "ULade2", VoltageContext.Instance);
            ULade3 = new Parameter<double>(this, "ULade3", VoltageContext.Instance);
            ULadeFloat = new Parameter<double>(this, "ULadeFloat", VoltageContext.Instance);
            Zyklus2 = new Parameter<double>(this, "Zyklus2", DayTime.Instance);
            Zyklus3 = new Parameter<double>(this, "Zyklus3", DayTime.Instance);
            KpBatterie = new Parameter<double>(this, "KpBatterie");
        }

        #region Definition der Methoden
        /// <summary>
        /// Computes charging currents for one step. Ladefaktor is the per-inverter load ratio: with
        /// AnzahlWR 3, Imax 10 and I_Soll -15 it is -0.5, and the curve is read at 0.5. In
        /// BulkPhase the requested cluster current is accepted and converted to battery current
        /// through the efficiency; in the other phases BerechneLadestrom sets the battery current
        /// and the cluster current is derived back by dividing by the efficiency. Returns the
        /// strategy current before limiting, while the out values carry the limited currents.
        /// </summary>
        internal double BerechneLaden(double I_Soll, out double IclusterIst, out double Ibatt, double Ubatt, double Ucluster)
        {
            double Pcluster = I_Soll * Ucluster;

            double Ladefaktor = Pcluster / AnzahlWR.Value / (Imax.Value * Ucluster);
            double Pbatt = Pcluster * wirkungsgradKennlinie.GetY(System.Math.Abs(Ladefaktor));

            double IbattBulk = Pbatt / Ubatt;
            double ILadeistErgebnis;
            if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.BulkPhase))
            {
                ILadeistErgebnis = IbattBulk;
                Ibatt = ILadeistErgebnis;
                IclusterIst = I_Soll;
            }
            else
            {
                if (!(ladestrategie.Value == Convert.ToInt32(Ladestrategie.Float)))
                {
                    // Only the Uo phases count charge time; Float has no time limit in
                    // IstLadezeitErreicht.
                    SummeLadeZeit.Value = SummeLadeZeit.Value + info.StepSize;
                }
                // The target voltage is looked up by the strategy's integer value, and the SOC
                // passed is the previous SOC output.
                ILadeistErgebnis = BerechneLadestrom((Ladestrategie)ladestrategie.Value, ladeSpannungen[ladestrategie.Value], Ubatt,
                  ILadeMax.Value, KpBatterie.Value, OutSOC.OldValue, TLade1.Value, TLade2.Value, TLade3.Value, info.StepSize);
                Ibatt = ILadeistErgebnis;
                Pbatt = Ibatt * Ubatt;
                Ladefaktor = Pbatt / AnzahlWR.Value / (Imax.Value * Ucluster);
                Pcluster = Pbatt * (1 / wirkungsgradKennlinie.GetY(System.Math.Abs(Ladefaktor)));
                IclusterIst = Pcluster / Ucluster;

            }

            // A positive cluster current would mean discharging, so charging then yields zero; a
            // Uo phase with SOC above its target gives a positive current and can end here.
            if (IclusterIst > 0)
            {
                IclusterIst = 0;
                Ibatt = 0;
            }
            else if (I_Soll < 0)
            {
                // The cluster may not charge harder than requested: with I_Soll -20 and a strategy
                // demand of -30 the cluster current becomes -20, and the battery current is
                // recomputed from it.
                if (-IclusterIst > -I_Soll)
                    IclusterIst = I_Soll;

                Ladefaktor = IclusterIst / AnzahlWR.Value / Imax.Value;
                Pcluster = IclusterIst * Ucluster;
                Pbatt = Pcluster * wirkungsgradKennlinie.GetY(System.Math.Abs(Ladefaktor));
                Ibatt = Pbatt / Ubatt;
            }
            // The limit is compared against and clamped to ILadeMax times the number of
            // inverters. The cluster current is then recomputed from the clamped
            // value.
            if (Ibatt < -ILadeMax.Value * AnzahlWR.Value) // Ladestrom auf den maximalen Ladestrom begrenzen
            {
                // Example: ILadeMax 20 with three inverters turns a battery current of -75 into
                // -60.
                Ibatt = -ILadeMax.Value * AnzahlWR.Value;
                Pbatt = Ibatt * Ubatt;
                Ladefaktor = Pbatt / AnzahlWR.Value / (Imax.Value * Ucluster);
                Pcluster = Pbatt * (1 / wirkungsgradKennlinie.GetY(System.Math.Abs(Ladefaktor)));
                IclusterIst = Pcluster / Ucluster;

            }
            // ILade_soll receives this value, so it can differ from the limited Ibatt.
            return ILadeistErgebnis;
        }
        /// <summary>
        /// Entry conditions per strategy: Boost and Float need SOC above 0.7, Float also less than
        /// 0.3 accumulated discharge, and Full and Equalizing need more days since their last end
        /// than Zyklus2 or Zyklus3. Dividing by 86400 turns seconds into days: FullEnde 0, time
        /// 864000 and Zyklus2 7 give 10 &gt; 7, enabling Full. Any other strategy returns false.
        /// </summary>
        bool IstStrategieFreigegeben(Ladestrategie lsgewünscht)
        {
            switch (lsgewünscht)
            {
                case Ladestrategie.Boost:
                    
                    return (SOC.Value > 0.7);
                case Ladestrategie.Full:
                     return (((info.SimulationTime - FullEnde.Value) / 86400) > Zyklus2.Value);
                case Ladestrategie.Equalizing:
                    
                    return ((info.SimulationTime - EqualizingEnde.Value) / 86400) > Zyklus3.Value ;                    
                case Ladestrategie.Float:
                    return (SOC.Value > 0.7 && KumulierteEntladungbeiFloat.Value < 0.3);                       
                    default:
                    return false;
            }
            
        }
        /// <summary>
        /// True once SummeLadeZeit exceeds the phase's limit; Float and BulkPhase return false
        /// here.
        /// </summary>
        bool IstLadezeitErreicht(Ladestrategie lsgewünscht)
        {
            switch (lsgewünscht)
            {
                case Ladestrategie.Boost:
                    return (SummeLadeZeit.Value > TLade1.Value);
                case Ladestrategie.Full:
                    return (SummeLadeZeit.Value > TLade2.Value);              
                case Ladestrategie.Equalizing:
                    return (SummeLadeZeit.Value > TLade3.Value);                                 
                default:
                    return false;
            }
        }
        /// <summary>
        /// Advances the charging state machine once per step in normal operation. The blocks are
        /// separate ifs in the order BulkPhase, Boost, Full, Equalizing, Float, so a transition
        /// made in one block is examined again by the following blocks in the same call: Boost can
        /// move on to Full, then Equalizing, then Float at once. A fall back to BulkPhase returns
        /// early and skips the interruption check at the end.
        /// </summary>
        void AktualisiereLadestrategie()
        {
            // State machine der Ladebegrenzern & Ladestrategiewechsel
            bool SwitchedToEntladen_2 = SwitchedToEntladen.Value;
            // SimulateTimeStep sets the flag again on every discharge step, so
            // SwitchedToEntladen_2 is true whenever the previous step discharged.
            SwitchedToEntladen.Value = false;
            Ladestrategie LSalt = (Ladestrategie)ladestrategie.Value;
            if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.BulkPhase))
            {
                // After a discharge step BulkPhase stays, without trying Boost.
                if (SwitchedToEntladen_2)
                {
                    ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
                    return;
                }
                else
                {
                    if (IstStrategieFreigegeben(Ladestrategie.Boost))
                    {
                        MerkeLadeStart();
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Boost);
                    }
                    else
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
                        return;
                    }
                }
                
            }
            if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.Boost))
            {
                if (SwitchedToEntladen_2)
                {
                    if (IstStrategieFreigegeben(Ladestrategie.Boost))
                    {
                        
                        MerkeLadeStart();
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Boost);
                    }
                    else
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
                        return;
                    }
   
                }
                // Full takes priority over Equalizing, and both over ending Boost by time.
                if (IstStrategieFreigegeben(Ladestrategie.Full))
                {                   
                    ladestrategie.Value = Convert.ToInt32(Ladestrategie.Full);
                }
                else
                {
                    if (IstStrategieFreigegeben(Ladestrategie.Equalizing))
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Equalizing);
                    }
                    else
                    {
                        if (IstLadezeitErreicht(Ladestrategie.Boost))
                        {
                            // Boost records no end time, so it starts no waiting period; it only
                            // resets the counters.
                            BeendeLadephase(Ladestrategie.Boost);
                            ladestrategie.Value = Convert.ToInt32(Ladestrategie.Float);
                        }
                        else
                        {
                           ladestrategie.Value = Convert.ToInt32(Ladestrategie.Boost);
                        }
                    }
                }
            }
            if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.Full))
            {
                if (SwitchedToEntladen_2)
                {
                    if (IstStrategieFreigegeben(Ladestrategie.Boost))
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Boost);
                    }
                    else
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
                        return;
                    }
                    
                }
                if (IstStrategieFreigegeben(Ladestrategie.Equalizing))
                {                   
                    ladestrategie.Value = Convert.ToInt32(Ladestrategie.Equalizing);                   
                }
                else
                {
                    if (IstLadezeitErreicht(Ladestrategie.Full))
                    {
                        BeendeLadephase(Ladestrategie.Full);
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Float);
                    }
                    else
                    {
                        if (SwitchedToEntladen_2)
                        {
                            // The start time is noted only when charging resumes after a
                            // discharge.
                            MerkeLadeStart();
                        }
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Full);
                    }
                }
            }
            if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.Equalizing))
            {
                if (SwitchedToEntladen_2)
                {
                    if (IstStrategieFreigegeben(Ladestrategie.Boost))
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Boost);
                    }
                    else
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
                        return;                                                    //Kein Boost, kann keine Ladung anstossen
                    }
                   
                }
                if (IstLadezeitErreicht(Ladestrategie.Equalizing))
                {
                    
                    BeendeLadephase(Ladestrategie.Equalizing);
                    ladestrategie.Value = Convert.ToInt32(Ladestrategie.Float);
                }
                else
                {
                    if (SwitchedToEntladen_2)
                    {
                        MerkeLadeStart();
                    }
                    ladestrategie.Value = Convert.ToInt32(Ladestrategie.Equalizing);
                }
            }
           
            // Float can also be reached from the phases above within this same call; if Float is
            // no longer enabled, Boost follows when SOC exceeds 0.7, else BulkPhase.
            if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.Float))
            {
                if (IstStrategieFreigegeben(Ladestrategie.Float))
                {
                    ladestrategie.Value = Convert.ToInt32(Ladestrategie.Float);
                }
                else
                {
                    if (IstStrategieFreigegeben(Ladestrategie.Boost))
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.Boost);
                    }
                    else
                    {
                        ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
                    }
                }
            }           

            // Compares the SOC stored at the interruption with the previous SOC input: 0.95 stored
            // and 0.93 now gives 0.02 and sets the flag. With SOCBeiSpannungsLadeEnde at 0 after a
            // phase end, no non-negative SOC sets it.
            if (SOCBeiSpannungsLadeEnde.Value - InSOC.OldValue > 0.01)
            {
                EntladungNachU0UnterbrechungMehrAls1Prozent.Value = true;
            }

            // When a Uo phase is resumed after discharge or entered from BulkPhase, a drop of more
            // than 0.01 halves the charge time already counted, e.g. 3600 s becomes 1800 s, so the
            // phase runs longer before IstLadezeitErreicht ends it.
            if (SwitchedToEntladen_2 || LSalt == Ladestrategie.BulkPhase)
            {
                if (Ladestrategien.IsUoLadung((Ladestrategie)ladestrategie.Value))
                {
                    if (EntladungNachU0UnterbrechungMehrAls1Prozent.Value)
                    {
                        SummeLadeZeit.Value = SummeLadeZeit.Value * 0.5;
                        EntladungNachU0UnterbrechungMehrAls1Prozent.Value = false;
                    }
                }
            }
        }
        void MerkeLadeStart()
        {
            ladeStartZeit = info.SimulationTime;
        }
        /// <summary>
        /// Closes a Uo phase: Full and Equalizing stamp their end time, which starts the Zyklus2 or
        /// Zyklus3 wait, and every phase clears the charge-time counter, the interruption SOC and
        /// flag, and the accumulated Float discharge.
        /// </summary>
        void BeendeLadephase(Ladestrategie lsgewünscht)
        {
            switch (lsgewünscht)
            {
                case Ladestrategie.Boost:
                    break;
                case Ladestrategie.Full:
                    FullEnde.Value = info.SimulationTime;
                    break;
                 case Ladestrategie.Equalizing:
                    EqualizingEnde.Value = info.SimulationTime;
                    break;
            }
            
            SummeLadeZeit.Value = 0;
            SOCBeiSpannungsLadeEnde.Value = 0;
            EntladungNachU0UnterbrechungMehrAls1Prozent.Value = false;
            KumulierteEntladungbeiFloat.Value = 0;
        }
        /// <summary>
        /// Returns the battery charge current for a strategy, negative for charging. A battery
        /// voltage above 1.5 times ULadeSoll gives 0 before the strategy is considered. Float draws
        /// a current proportional to the previous SOC: SOCalt 0.9, KpBatterie 100 and StepSize 60
        /// give -(0.9 * 0.02 * 100) / 60 = -0.03.
        /// </summary>
        double BerechneLadestrom(Ladestrategie strategie, double ULadeSoll, double Ubatt, double ILadeMax, double KpBatterie, 
            double SOCalt, double T1Boost, double T2Full, double T3Equalizing, double StepSize)
        {
            if ((1.5 * ULadeSoll - Ubatt) < 0)
            {
                return 0;
            }
            else if (strategie.Equals(Ladestrategie.BulkPhase))
            {
                return -ILadeMax;
            }
            else if (strategie.Equals(Ladestrategie.Float))
            {
                return -(SOCalt * 0.02 * KpBatterie) / StepSize;
            }
            else
            {
                // Natural logarithm of 2; with tau 1, exp(-Loge2 * T) equals 2 to the power -T.
                double Loge2 = 0.693147181;
                double tau = 1;
                // SOC targets are 0.88 for Boost, 0.96 for Full and 1 for Equalizing; the time
                // constants are the phase time limits divided by 3600.
                double SOCZiel = 0.7;
                double Tzeitkonstante = 0;
                switch (strategie)
                {
                    case Ladestrategie.Boost:
                        SOCZiel = 0.88;
                        Tzeitkonstante = T1Boost / 3600;
                        break;
     
                    case Ladestrategie.Full:
                        SOCZiel = 0.96;
                        Tzeitkonstante = T2Full / 3600;
                        break;
                    case Ladestrategie.Equalizing:
                        SOCZiel = 1;
                        Tzeitkonstante = T3Equalizing / 3600;
                        break;
                }

                // For a positive time constant the denominator is negative, so SOC below target
                // yields a negative charging current. Example: Boost, SOC 0.78, KpBatterie 100 and
                // T1Boost 7200 give T 2, a denominator of 0.25 - 1 = -0.75, and 0.1 * 100 *
                // 0.693147 / -0.75 ≈ -9.24. Above target the result is positive and BerechneLaden
                // sets both currents to 0.
                double ILadeSollwert = (SOCZiel - SOC.Value) * KpBatterie * Loge2 / (tau * (System.Math.Exp(-Loge2 / tau * Tzeitkonstante) - 1));
                double t = 0;
                // With t at 0 this factor is 1, so ILadesoll equals ILadeSollwert.
                double ILadeExponentialFunktion = System.Math.Exp(-t * Loge2 / tau);

                double ILadesoll = ILadeSollwert * ILadeExponentialFunktion;


                return ILadesoll;
            }
        }
        /// <summary>
        /// Computes discharge currents under the inverter overload rules. The demand is split per
        /// inverter and passed through a three-state machine: Abschalten passes it up to Imax, an
        /// excess starts Überlast, which allows up to Imax30 for less than 1800 s, and then Max
        /// caps at Imax until the recovery window ends. MaxSchritt and CheckAktiv ask
        /// SimulateTimeStep for a shorter step when the current step would cross a window end.
        /// </summary>
        void BerechneEntladen(double I_Soll, out double IclusterIst, out double Ibatt, double Ubatt, double Ucluster, out bool CheckAktiv, out double MaxSchritt)
        {

            double _I_Soll = 0;
            double _I_SollAnzahlWR;
            _I_SollAnzahlWR = I_Soll / AnzahlWR.Value;

            CheckAktiv = false;
            MaxSchritt = 0;

            // Window example: UeberlastTrigger 10000 s and Erholungszeit 60 give 10000 + 90 * 60 =
            // 15400 s, after which any other state returns to Abschalten.
            if (BattWRBetrieb.Value != Convert.ToInt32(BattWRBetrieb_Typ.Abschalten))
            {
                // nach Ablauf von Überlast- und Erholungszeit auf Abschalten zurücksetzen
                if (info.SimulationTime > UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60)
                    BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Abschalten);
            }

            if (BattWRBetrieb.Value == Convert.ToInt32(BattWRBetrieb_Typ.Abschalten))
            {
                // Example: I_Soll 45 with three inverters is 15 each; with Imax 12 and Imax30 14
                // this starts an overload at 14 per inverter, 42 for the cluster.
                if (_I_SollAnzahlWR > Imax.Value)
                {
                    BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Überlast);
                    UeberlastTrigger.Value = info.SimulationTime;

                    _I_Soll = System.Math.Min(_I_SollAnzahlWR, Imax30.Value);

                    MaxSchritt = 1800;
                    if (info.StepSize > MaxSchritt)  // Schrittweite begrenzen, wenn die Überlastzeit in einem Schritt überschritten würde
                        CheckAktiv = true;
                }
                else
                {
                    _I_Soll = _I_SollAnzahlWR;
                }
            }
            else if (BattWRBetrieb.Value == Convert.ToInt32(BattWRBetrieb_Typ.Überlast))
            {
                if (info.SimulationTime < UeberlastTrigger.Value + 1800) // Überlast höchstens 30 Minuten
                {
                    if (_I_SollAnzahlWR > Imax.Value)
                    {
                        _I_Soll = System.Math.Min(_I_SollAnzahlWR, Imax30.Value);
                    }
                    else
                    {

                        _I_Soll = _I_SollAnzahlWR;
                        BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Max);
                    }
                }
                else
                {
                    // Overload time used up: the state moves to Max, and an excess is capped at
                    // Imax with the step limited to the rest of the recovery window.
                    BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Max);
                    if (_I_SollAnzahlWR > Imax.Value)
                    {
                        _I_Soll = Imax.Value;
                        MaxSchritt = UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60 - info.SimulationTime;
                        if (info.StepSize > MaxSchritt)  // Schrittweite bis zum Ende der Erholungszeit begrenzen
                            CheckAktiv = true;
                    }
                    else
                    {

                        _I_Soll = _I_SollAnzahlWR;
                    }
                }
            }
            else if (BattWRBetrieb.Value == Convert.ToInt32(BattWRBetrieb_Typ.Max))
            {
                if (info.SimulationTime < UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60)
                {
                    if (_I_SollAnzahlWR > Imax.Value)
                    {
                        _I_Soll = Imax.Value;
                        MaxSchritt = UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60 - info.SimulationTime;
                        if (info.StepSize > MaxSchritt)  // Schrittweite bis zum Ende der Erholungszeit begrenzen
                            CheckAktiv = true;
                    }
                    else
                        _I_Soll = _I_SollAnzahlWR;
                }
                else
                {
                    // Recovery window over while in Max: a new excess restarts the overload,
                    // otherwise the state returns to Abschalten.
                    if (_I_SollAnzahlWR > Imax.Value)
                    {
                        BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Überlast);
                        UeberlastTrigger.Value = info.SimulationTime;
                        _I_Soll = System.Math.Min(_I_SollAnzahlWR, Imax30.Value);

                        MaxSchritt = 1800;
                        if (info.StepSize > MaxSchritt)  // Schrittweite begrenzen, wenn die Überlastzeit in einem Schritt überschritten würde
                            CheckAktiv = true;
                    }
                    else
                    {
                        BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Abschalten);
                        _I_Soll = _I_SollAnzahlWR;
                    }
                }
            }

            // An SOC of exactly 0 gives no cluster current, whatever the overload state allowed.
            if (SOC.Value == 0)
            {
                IclusterIst = 0;
            }
            else
            {
                IclusterIst = _I_Soll * AnzahlWR.Value;
            }

            double Ladefaktor = IclusterIst / AnzahlWR.Value / Imax.Value;
            double Pcluster = IclusterIst * Ucluster;
            // Dividing by the efficiency makes battery power exceed cluster power: efficiency 0.9
            // and 900 W at the cluster need 1000 W from the battery.
            double Wirkungsgrad = 1 / wirkungsgradKennlinie.GetY(Ladefaktor);
            double Pbatt = Pcluster * Wirkungsgrad;

            // Battery current uses the Ubatt argument, while the cluster power above used
            // Ucluster.
            Ibatt = Pbatt / Ubatt;


        }
        /// <summary>
        /// Chooses the battery-saving stage from SOC and returns true only at or below SOCStufe3,
        /// where the stage becomes Aus with a zero standby current and a message. Stage 2 is
        /// checked before stage 1, so it wins when both controllers trigger. FaktorStandby is a
        /// current: the stage's power divided by Ubatt, e.g. 50 W at 48 V is about 1.04 A.
        /// </summary>
        bool PruefeBatterieschonbetrieb(out double FaktorStandby, double Ubatt)
        {
            bool Rückgabefunktion = false;
            if (SOC.Value <= SOCStufe3.Value)
            {
                Battschonbetrieb.Value = Convert.ToInt32(Battschonbetrieb_Typ.Aus);
                FaktorStandby = 0;
                Rückgabefunktion = true;
                Meldungen.Value = ("_Batteriespannung sichern");
            }
            else if (socSteuerungStufe2.Check(SOC.Value))
            {
                Battschonbetrieb.Value = Convert.ToInt32(Battschonbetrieb_Typ.StandByStufe2);
                FaktorStandby = P_StandBy.Value / Ubatt;
            }
            else if (socSteuerungStufe1.Check(SOC.Value))
            {
                Battschonbetrieb.Value = Convert.ToInt32(Battschonbetrieb_Typ.StandByStufe1);
                FaktorStandby = P_StandBy.Value / Ubatt;         
            }
            else
            {
                Battschonbetrieb.Value = Convert.ToInt32(Battschonbetrieb_Typ.AusStandBy);
                FaktorStandby = P_OhneLast.Value / Ubatt;                
            }
            return Rückgabefunktion;
        }

       #endregion

       #region Methods
       /// <summary>Calculates one time step of the component.</summary>
       [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
       protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Pass 0 and pass 1 alternate through loop; pass 0 returns without advancing loop
            // while either input lacks a new value, so it runs again.
            SimulationStatus status = SimulationStatus.Complete;
            bool erreichtesSOCLimit = false;
            bool CheckAktiv = false;

            switch (loop)
            {
                case 0:
                    if (InIcluster_soll.NewValueAvailable == false || InUcluster.NewValueAvailable==false)
                        return status;
                    double I_Soll = InIcluster_soll.NewValue;
                    // Ubatt here holds the cluster voltage input; the previous battery voltage is
                    // read below as Ubatt_alt.
                    double Ubatt = InUcluster.NewValue;

                    // Messages are cleared each step; PruefeBatterieschonbetrieb may set one
                    // again.
                    Meldungen.Value = string.Empty;

                    double Ubatt_alt = InUbatt.OldValue;
                    // ILadeSoll (capital S) receives the strategy current for ILade_soll, while
                    // ILadesoll receives the actual cluster current for OutIcluster_ist.
                    double ILadeSoll = 0d;

                    double ILadesoll = 0;
                    double Ibatt;
                    double MaxSchritt=0;
                    // Only in normal operation does the strategy advance and the cluster charge or
                    // discharge; in a standby stage or Aus the cluster current is 0 and Ibatt
                    // carries the standby current.
                    if (Battschonbetrieb.Value == Convert.ToInt32(Battschonbetrieb_Typ.AusStandBy))
                    {
                        AktualisiereLadestrategie();
                        
                        // Discharge is chosen for a non-negative demand unless a generator is
                        // present and the previous step's strategy output was a Uo phase; with a
                        // generator during Full, a demand of 0 still goes to BerechneLaden.
                        if (I_Soll >= 0 && ((!Ladestrategien.IsUoLadung((Ladestrategie)OutLoadStrategy.OldValue) && GeneratorVorhanden.Value) || (!GeneratorVorhanden.Value)))
                        {
                            // On each discharge step the interruption is noted: Full and
                            // Equalizing record the SOC for the drop check, and Boost restarts its
                            // charge time.
                            if (SwitchedToEntladen.Value == false)
                            {
                                if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.Full) ||
                                    ladestrategie.Value == Convert.ToInt32(Ladestrategie.Equalizing))
                                {
                                    SOCBeiSpannungsLadeEnde.Value = SOC.Value;
                                }
                                if (ladestrategie.Value == Convert.ToInt32(Ladestrategie.Boost)) // reset          
                                {
                                    SummeLadeZeit.Value = 0;
                                }

                                SwitchedToEntladen.Value = true;

                            }
                            ///////////////Rechnung des Ladesollwertes////////////////
                            erreichtesSOCLimit = PruefeBatterieschonbetrieb(out Ibatt, Ubatt);
                            // PruefeBatterieschonbetrieb has already written the standby current
                            // into Ibatt; BerechneEntladen overwrites it only while the stage
                            // stays normal.
                            if (Battschonbetrieb.Value == Convert.ToInt32(Battschonbetrieb_Typ.AusStandBy))
                            {
                                BerechneEntladen(I_Soll, out ILadesoll, out Ibatt, Ubatt_alt, Ubatt, out CheckAktiv, out MaxSchritt);

                            }
                            else
                            {
                                ILadesoll = 0;
                            }
                            // Adds the SOC difference between the previous SOC output and the
                            // stored SOC to the Float discharge total.
                            KumulierteEntladungbeiFloat.Value = KumulierteEntladungbeiFloat.Value + (OutSOC.OldValue - SOC.Value);
                            LadestrategieLogger.Value = "Entladung";
                        }
                        else
                        {
                            ///////////////Rechnung des Ladesollwertes////////////////
                            ILadeSoll=BerechneLaden(I_Soll, out ILadesoll, out Ibatt, Ubatt_alt, Ubatt);
                            // The logger holds the strategy's integer value while charging and the
                            // text Entladung while discharging.
                            LadestrategieLogger.Value = ladestrategie.Value.ToString();
                        }
                    }
                    else
                    {
                        ILadesoll = 0;
                        erreichtesSOCLimit = PruefeBatterieschonbetrieb(out Ibatt, Ubatt);

                        // In standby stage 2 a check runs at most every 7200 s; a charging demand
                        // at that check returns the cluster to normal operation.
                        if (Battschonbetrieb.Value == Convert.ToInt32(Battschonbetrieb_Typ.StandByStufe2))
                        {
                            if (info.SimulationTime - Stufe2LastCheck.Value >= 7200) // 2 Stunden
                            {
                                Stufe2LastCheck.Value = info.SimulationTime;
                                if (I_Soll < 0)
                                {
                                    Battschonbetrieb.Value = Convert.ToInt32(Battschonbetrieb_Typ.AusStandBy);
                                }
                            }
                        }
                    }
                    ILade_soll.NewValue = ILadeSoll;
                    OutIcluster_ist.NewValue = ILadesoll;
                    OutIbatt.NewValue = Ibatt;
                    OutLoadStrategy.NewValue = ladestrategie.Value;
                    // Pass 1 follows once the SOC input is updated.
                    loop++;
                    // SOC at or below SOCStufe3 requests iteration; otherwise an overload window
                    // shorter than the step requests MaxSchritt as step size; else the step
                    // completes.
                    if (erreichtesSOCLimit)
                        status = SimulationStatus.Iterate;
                    else if (CheckAktiv)
                    {
                        requestedStepSize = MaxSchritt;
                        status = SimulationStatus.Complete | SimulationStatus.TimeLimited;
                    }
                    else
                        status = SimulationStatus.Complete|SimulationStatus.MinStep;
                    break;

                case 1:

                    // Pass 1 waits for the new SOC, adds the drop to the Float discharge total
                    // after a discharge step, stores and forwards the SOC, then resets to pass 0.
                    if (InSOC.NewValueAvailable == false)
                        return status;
                    if (SwitchedToEntladen.Value)
                    {
                        KumulierteEntladungbeiFloat.Value = KumulierteEntladungbeiFloat.Value + (SOC.Value - InSOC.NewValue);
                    }
                    SOC.Value = InSOC.NewValue;
                    OutSOC.NewValue = InSOC.NewValue;
                    loop = 0;
                    status = SimulationStatus.Success;
                    
                    break;
            }
            return status;
        }

        /// <summary>Initialize the component.</summary>
        protected override void Initialise()
        {
            // The spline and the SOC controllers depend on parameter values and exist only after
            // this runs; the state machines start in BulkPhase, Abschalten and AusStandBy, and SOC
            // starts from OutSOC.OldValue.
            base.Initialise();
            wirkungsgradKennlinie = new Spline(Auslastung_x.Value, WK_y.Value);
            ladestrategie.Value = Convert.ToInt32(Ladestrategie.BulkPhase);
            BattWRBetrieb.Value = Convert.ToInt32(BattWRBetrieb_Typ.Abschalten);
            Battschonbetrieb.Value = Convert.ToInt32(Battschonbetrieb_Typ.AusStandBy);

            SOC.Value = OutSOC.OldValue;

            // The arguments are reordered so the smaller of T1 and T2 comes first; the SOCStufe1 +
            // 0.05 and SOCStufe1 pair moves with T1, the 0.05 and 0 pair with T2.
            if (T1Stufe1.Value > T2Stufe1.Value)
                 socSteuerungStufe1 = new SOC_Steuerung(T2Stufe1.Value, T1Stufe1.Value, 0.05, 0, SOCStufe1.Value + 0.05, SOCStufe1.Value, info);
            else 
                socSteuerungStufe1 = new SOC_Steuerung(T1Stufe1.Value, T2Stufe1.Value, SOCStufe1.Value + 0.05, SOCStufe1.Value, 0.05, 0, info);

            // Same ordering for stage 2.
            if (T1Stufe2.Value > T2Stufe2.Value)
                 socSteuerungStufe2 = new SOC_Steuerung(T2Stufe2.Value, T1Stufe2.Value, 0.05, 0, SOCStufe2.Value + 0.05, SOCStufe2.Value, info);
            else 
                socSteuerungStufe2 = new SOC_Steuerung(T1Stufe2.Value, T2Stufe2.Value, SOCStufe2.Value + 0.05, SOCStufe2.Value, 0.05, 0, info);

            // Indexed by the integer values of Ladestrategie, which BerechneLaden uses directly;
            // BulkPhase gets voltage 0.
            ladeSpannungen = new double[5];
            ladeSpannungen[Convert.ToInt32(QuareTix.SimulationElectricalSystems.Ladestrategie.BulkPhase)] = 0;
            ladeSpannungen[Convert.ToInt32(QuareTix.SimulationElectricalSystems.Ladestrategie.Boost)] = ULade1.Value;
            ladeSpannungen[Convert.ToInt32(QuareTix.SimulationElectricalSystems.Ladestrategie.Full)] = ULade2.Value;
            ladeSpannungen[Convert.ToInt32(QuareTix.SimulationElectricalSystems.Ladestrategie.Equalizing)] =ULade3.Value;
            ladeSpannungen[Convert.ToInt32(QuareTix.SimulationElectricalSystems.Ladestrategie.Float)] = ULadeFloat.Value;
        }
        #endregion

        #region Ports
        /// <summary>
        /// Port fields created in the constructor; pass 0 writes the current and strategy outputs,
        /// pass 1 writes OutSOC.
        /// </summary>
        public Port<double> OutIbatt;
        public Port<double> InUbatt;
        public Port<double> InIcluster_soll;
        public Port<double> OutIcluster_ist;
        public Port<double> OutSOC;
        public Port<double> InSOC;
        public Port<double> InUcluster;
        public Port<double> ILade_soll;
        public Port<int> OutLoadStrategy;


        #endregion
    }
}
