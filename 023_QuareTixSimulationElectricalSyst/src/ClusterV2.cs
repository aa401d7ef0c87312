/*
 * Simulates a cluster of battery inverters in a stepped simulation, turning a requested cluster
 * current into an actual battery-side current, a charging setpoint and a battery power.
 * SimulateTimeStep runs two passes chosen by the loop counter. The first waits for setpoint and
 * cluster voltage, runs the charge-stage machine in SOCUSummenZeit, and routes charging through
 * Strom_pro_Cluster and SolarLadung or discharging through the overload machine in
 * Eingangsstrom_pro_Cluster. The second waits for SOC and battery power, derives the actual
 * current and stores the SOC. BattschonbetriebFunktion can override both paths with a standby
 * draw, and Initialise must run first to build the efficiency spline.
 */
using System;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;
using QuareTix.SimulationLibrary;
using System.ComponentModel;
using System.Diagnostics;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Stage, overload and protection state live in StateVariable fields, so each step's decisions
    /// depend on what earlier steps left behind.
    /// </summary>
    public class ClusterV2 : Component
    {
        #region Parameter

        /// <summary>
        /// Y values of the curve, paired index by index with Auslastung_x; Initialise builds
        /// KennlinieWR from the two arrays.
        /// </summary>
        public ParameterArray<double> WK_y;
        public ParameterArray<double> Auslastung_x;
        /// <summary>
        /// Both powers are divided by the cluster voltage in BattschonbetriebFunktion to give a
        /// current; P_StandBy applies on protection levels 1 and 2, P_OhneLast on level 0.
        /// </summary>
        public Parameter<double> P_StandBy;
        public Parameter<double> P_OhneLast;

        /// <summary>
        /// Divides cluster currents into per-inverter currents and multiplies per-inverter limits
        /// back up to cluster values.
        /// </summary>
        public Parameter<double> AnzahlWR;
        /// <summary>
        /// Per-inverter current limit outside the overload window; it also normalises the load
        /// fraction looked up on the efficiency spline.
        /// </summary>
        public Parameter<double> Imax;
        /// <summary>
        /// Per-inverter limit allowed during the first 30 minutes after an overload starts.
        /// </summary>
        public Parameter<double> Imax30;
        /// <summary>
        /// Minutes added after the 30-minute overload window before BattWRBetrieb may return to 0.
        /// </summary>
        public Parameter<double> Erholungszeit;
        /// <summary>
        /// Start and end times of the protection windows; Initialise passes them to SOC_Steuerung
        /// in ascending order whichever way round they are set.
        /// </summary>
        public Parameter<int> T1Stufe1;
        public Parameter<int> T2Stufe1;
        public Parameter<int> T1Stufe2;
        public Parameter<int> T2Stufe2;
        /// <summary>
        /// SOCStufe3 is the hard floor that stops the cluster; the other two feed the SOC_Steuerung
        /// windows.
        /// </summary>
        public Parameter<double> SOCStufe1;
        public Parameter<double> SOCStufe2;
        public Parameter<double> SOCStufe3;

        /// <summary>
        /// When false, every non-negative setpoint takes the discharge path; when true, discharge
        /// is also skipped while the previous output stage is one Ladestrategien.IsUoLadung
        /// accepts.
        /// </summary>
        public Parameter<bool> GeneratorVorhanden;
        /// <summary>
        /// Scales every charging current computed in SolarLadung.
        /// </summary>
        public Parameter<double> KpBatterie;
        /// <summary>
        /// Per-inverter charge limit; multiplied by AnzahlWR it is the most negative value
        /// Strom_pro_Cluster allows.
        /// </summary>
        public Parameter<double> ILadeMax;
        /// <summary>
        /// Charge durations in seconds: SolarLadung divides them by 3600, and
        /// HasToSwitchBackToLowerStage compares them with SummeLadeZeit.
        /// </summary>
        public Parameter<double> TLade1;
        public Parameter<double> TLade2;
        public Parameter<double> TLade3;
        /// <summary>
        /// Days that must pass after FullEnde or EqualizingEnde before Full or Equalizing is
        /// entered again.
        /// </summary>
        public Parameter<double> Zyklus2;
        public Parameter<double> Zyklus3;
        /// <summary>
        /// Initialise copies these into LadeSpannungenAbsteigend by stage number, so the stage
        /// index picks its voltage.
        /// </summary>
        public Parameter<double> ULade1;
        public Parameter<double> ULade2;
        public Parameter<double> ULade3;
        public Parameter<double> ULadeFloat;
        #endregion

        /// <summary>
        /// Maps a per-inverter load fraction to the factor that scales current across the inverter.
        /// </summary>
        private Spline KennlinieWR;
        private SOC_Steuerung Stufe1;
        private SOC_Steuerung Stufe2;
        /// <summary>
        /// Simulation time of the last 2-hour check that may release protection level 2.
        /// </summary>
        public StateVariable<double> Stufe2LastCheck;
        /// <summary>
        /// Simulation time at which the current overload episode began; every overload window is
        /// measured from it.
        /// </summary>
        public StateVariable<double> UeberlastTrigger;

        /// <summary>
        /// Charge voltage per stage index 0 to 4; index 0 is zero because stage 0 never charges.
        /// </summary>
        private double[] LadeSpannungenAbsteigend;
        /// <summary>
        /// Written by SetStageSwitchTime with the simulation time of a stage switch.
        /// </summary>
        private double StufenWechselZeit;
        /// <summary>
        /// Setpoint read in the first pass and compared with the computed actual current in the
        /// second.
        /// </summary>
        private double Icluster_soll = 0;
        /// <summary>
        /// Efficiency factor stored in the first pass and multiplied with the battery power in the
        /// second; the out parameters of the same name in the helper methods are separate
        /// variables.
        /// </summary>
        private double Fwk_cluster = 0;

        #region StateVariablen
        /// <summary>
        /// Charge stage 0 to 4, numbered as the comments in SOCUSummenZeit mark them: discharge,
        /// boost, full, equalizing, float.
        /// </summary>
        public StateVariable<int> ladestrategie;
        /// <summary>
        /// Overload state: 0 normal, 1 inside the 30-minute overload window, 2 recovering until
        /// Erholungszeit has also passed.
        /// </summary>
        public StateVariable<int> BattWRBetrieb;
        /// <summary>
        /// Protection level 0 to 3 set by BattschonbetriebFunktion; any non-zero level blocks the
        /// charge-stage machine.
        /// </summary>
        public StateVariable<int> Battschonbetrieb;
        public StateVariable<double> SOC;
        /// <summary>
        /// Seconds spent charging in stages 1 to 3; compared against TLade1 to TLade3 and reset or
        /// halved on stage changes.
        /// </summary>
        public StateVariable<double> SummeLadeZeit;
        /// <summary>
        /// SOC saved when discharge interrupts stage 2 or 3; a later drop of more than 0.01 below
        /// it sets EntladungNachU0UnterbrechungMehrAls1Prozent.
        /// </summary>
        public StateVariable<double> SOCBeiSpannungsLadeEnde;
        public StateVariable<double> FullEnde;
        public StateVariable<double> EqualizingEnde;
        /// <summary>
        /// SOC lost while discharging; Float is kept only while it stays below 0.3.
        /// </summary>
        public StateVariable<double> KumulierteEntladungbeiFloat;

        /// <summary>
        /// Set on the first discharge step and read and cleared by the next SOCUSummenZeit call, so
        /// it marks a discharge that happened since the last stage decision.
        /// </summary>
        public StateVariable<bool> SwitchedToEntladen;
        public StateVariable<bool> EntladungNachU0UnterbrechungMehrAls1Prozent;
        
        /// <summary>
        /// Cleared at the start of each first pass and set only when SOC reaches the SOCStufe3
        /// floor.
        /// </summary>
        public NoticeStateVariable Meldungen;
        public NoticeStateVariable LadestrategieLogger;

        #endregion


        #region Ports
        /// <summary>
        /// Battery power, formed as minus the chosen current times the InUbatt voltage.
        /// </summary>
        public AveragePort OutPbatt;
        /// <summary>
        /// Its previous value is used as the battery-side voltage in both current helpers and in
        /// the power output.
        /// </summary>
        public Port<double> InUbatt;
        public AveragePort InIcluster_soll;
        public AveragePort OutIcluster_ist;
        public Port<double> OutSOC;
        public Port<double> InSOC;
        public Port<double> InUcluster;
        public AveragePort ILade_soll;
        public Port<int> OutLoadStrategy;
        public AveragePort InPBat;
        /// <summary>
        /// A positive previous value further caps the per-inverter discharge limits in
        /// Eingangsstrom_pro_Cluster.
        /// </summary>
        public AveragePort InPMaxBat;
        #endregion

        #region Konstruktor

        /// <summary>
        /// Registers every port, state variable and parameter under a string key; values are only
        /// read later, in Initialise and SimulateTimeStep.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public ClusterV2(string name, SimulationInfo info)
            : base(name, info)
        {
            #region Ports initialisieren

            InUbatt = new Port<double>(this, "ClusterV2.InUbatt", info, VoltageContext.Instance, PortClassification.Input);
            InIcluster_soll = new AveragePort(this, "ClusterV2.InIcluster_soll", info, CurrentContext.Instance, PortClassification.Input);
            InSOC = new Port<double>(this, "ClusterV2.InSOC", info, SOCContext.Instance, PortClassification.Input);
            InUcluster = new Port<double>(this, "ClusterV2.InUcluster", info, VoltageContext.Instance, PortClassification.Input);
            ILade_soll = new AveragePort(this, "ClusterV2.ILade_soll", info, CurrentContext.Instance, PortClassification.Input);
            InPBat = new AveragePort(this, "ClusterV2.InPBat", info, PowerContext.Instance, PortClassification.Input);
            InPMaxBat = new AveragePort(this, "ClusterV2.InPMaxBat", info, PowerContext.Instance, PortClassification.Input);

            OutPbatt = new AveragePort(this, "ClusterV2.OutPbatt", info, PowerContext.Instance, PortClassification.Output);
            OutIcluster_ist = new AveragePort(this, "ClusterV2.OutISoll", info, CurrentContext.Instance, PortClassification.Output);
            OutSOC = new Port<double>(this, "ClusterV2.OutSOC", info, SOCContext.Instance, PortClassification.Output);
            OutLoadStrategy = new Port<int>(this, "Cluster.OutLoadStrategie", info, YesNo.Instance, PortClassification.Output);

            #endregion

            #region StateVariablen initialisieren

            ladestrategie = new StateVariable<int>(this, "ClusterV2.ladestrategie", info);
            BattWRBetrieb = new StateVariable<int>(this, "ClusterV2.BattWRBetrieb", info);
            Battschonbetrieb = new StateVariable<int>(this, "ClusterV2.Battschonbetrieb", info);

            Meldungen = new NoticeStateVariable(this, "ClusterV2.Meldungen", info, NoticeContext.Instance);
            LadestrategieLogger = new NoticeStateVariable(this, "ClusterV2.LadestrategieLogger", info, NoticeContext.Instance);

            SOC = new StateVariable<double>(this, "ClusterV2.SOC", info);
            UeberlastTrigger = new StateVariable<double>(this, "ClusterV2.UeberlastTrigger", info);
            Stufe2LastCheck = new StateVariable<double>(this, "ClusterV2.Stufe2LastCheck", info);

            SummeLadeZeit = new StateVariable<double>(this, "ClusterV2.SummeLadeZeit", info);
            SOCBeiSpannungsLadeEnde = new StateVariable<double>(this, "ClusterV2.SOCBeiSpannungsladeende", info);
            FullEnde = new StateVariable<double>(this, "ClusterV2.FullEnde", info);
            EqualizingEnde = new StateVariable<double>(this, "ClusterV2.EqualizingEnde", info);
            KumulierteEntladungbeiFloat = new StateVariable<double>(this, "ClusterV2.KumulierteEntladungbeifloat", info);

            SwitchedToEntladen = new StateVariable<bool>(this, "ClusterV2.SwitchedtoEntladen", info);
            EntladungNachU0UnterbrechungMehrAls1Prozent = new StateVariable<bool>(this, "ClusterV2.EntladungNachU0UnterbrechungmehrAls1Prozent", info);

            #endregion

            #region Parameter initialisieren
            WK_y = new ParameterArray<double>(this, "ClusterV2.Wirkungsekennlinie_y", Faktor0bis1.Instance);
            Auslastung_x = new ParameterArray<double>(this, "ClusterV2.Wirkungsekennlinie_x", Faktor0bis1.Instance);
            AnzahlWR = new Parameter<double>(this, "ClusterV2.AnzahlWR", NumberOf.Instance);

            Imax = new Parameter<double>(this, "ClusterV2.IMax", CurrentContext.Instance);
            Imax30 = new Parameter<double>(this, "ClusterV2.IMax30", CurrentContext.Instance);
            Erholungszeit = new Parameter<double>(this, "ClusterV2.Erholungszeit", MinuteTime.Instance);
            P_StandBy = new Parameter<double>(this, "ClusterV2.P_SB", PowerContext.Instance);
            P_OhneLast = new Parameter<double>(this, "ClusterV2.P_DW", PowerContext.Instance);
            T1Stufe1 = new Parameter<int>(this, "ClusterV2.LAstufe1.von", TimeContext.Instance);
            T2Stufe1 = new Parameter<int>(this, "ClusterV2.LAstufe1.bis", TimeContext.Instance);
            T1Stufe2 = new Parameter<int>(this, "ClusterV2.LAstufe2.von", TimeContext.Instance);
            T2Stufe2 = new Parameter<int>(this, "ClusterV2.LAstufe2.bis", TimeContext.Instance);
            SOCStufe1 = new Parameter<double>(this, "ClusterV2.LAStufe1.SOC", Faktor0bis1.Instance);
            SOCStufe2 = new Parameter<double>(this, "ClusterV2.LAStufe2.SOC", Faktor0bis1.Instance);
            SOCStufe3 = new Parameter<double>(this, "ClusterV2.LAStufe3.SOC", Faktor0bis1.Instance);
            GeneratorVorhanden = new Parameter<bool>(this, "ClusterV2.GeneratorVorhanden", YesNoDefaultYes.Instance);
            ILadeMax = new Parameter<double>(this, "ClusterV2.ILadeMax", CurrentContext.Instance);
            TLade1 = new Parameter<double>(this, "ClusterV2.TLade1", TimeContext.Instance);
            TLade2 = new Parameter<double>(this, "ClusterV2.TLade2", TimeContext.Instance);
            TLade3 = new Parameter<double>(this, "ClusterV2.TLade3", TimeContext.Instance);
            ULade1 = new Parameter<double>(this, "ClusterV2.ULade1", VoltageContext.Instance);
            ULade2 = new Parameter<double>(this, "ClusterV2.ULade2", VoltageContext.Instance);
            ULade3 = new Parameter<double>(this, "ClusterV2.ULade3", VoltageContext.Instance);
            ULadeFloat = new Parameter<double>(this, "ClusterV2.ULadeFloat", VoltageContext.Instance);
            Zyklus2 = new Parameter<double>(this, "ClusterV2.Zyklus2", DayTime.Instance);
            Zyklus3 = new Parameter<double>(this, "ClusterV2.Zyklus3", DayTime.Instance);
            KpBatterie = new Parameter<double>(this, "ClusterV2.KpBat");

            #endregion
        }

        #endregion

        /// <summary>
        /// Converts a cluster-side current into a battery-side current through the efficiency
        /// curve, or during a charge stage takes the SolarLadung setpoint and converts it back to
        /// the cluster side. OutputI is the cluster-side current, Fwk_cluster the battery-side one,
        /// and the return value is the raw setpoint. Charging currents are negative here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal double Strom_pro_Cluster(double InputI, out double OutputI, out double Fwk_cluster, double Umon, double UPluspol)
        {
            #region Strom pro Cluster

            double Icluster_soll;
            // Example: InputI -60 with 3 inverters and Imax 40 gives P = -60/3/40 = -0.5, so the
            // curve is read at 0.5 and the voltage terms cancel.
            double X = InputI * UPluspol;
            double P = X / AnzahlWR.Value / (Imax.Value * UPluspol);
            double XX = X * KennlinieWR.GetY(Math.Abs(P));
            double I = XX / Umon;

            // Stage 0 passes the converted current through without a charge setpoint.
            if (this.ladestrategie.Value == 0)
            {
                Icluster_soll = I;
                Fwk_cluster = Icluster_soll;
                OutputI = InputI;
            }
            else
            {
                // Float time is not counted, so only stages 1 to 3 can time out in
                // HasToSwitchBackToLowerStage.
                if (this.ladestrategie.Value != 4)
                {
                    SummeLadeZeit.Value += info.StepSize;
                }
                // The stage number both selects the charge voltage and is cast to the stage passed
                // to SolarLadung.
                Icluster_soll = SolarLadung((Ladestrategie)ladestrategie.Value, LadeSpannungenAbsteigend[ladestrategie.Value], Umon, ILadeMax.Value, KpBatterie.Value, OutSOC.OldValue, TLade1.Value, TLade2.Value, TLade3.Value, info.StepSize);

                Fwk_cluster = Icluster_soll;

                // Reverse conversion: battery power divided by the efficiency factor, then by the
                // cluster voltage.
                I = Fwk_cluster * Umon;
                P = I / AnzahlWR.Value / (Imax.Value * UPluspol);
                X = I * (1 / KennlinieWR.GetY(Math.Abs(P)));
                OutputI = X / UPluspol;
            }

            // A positive result would discharge the battery during charging, so current and
            // setpoint are zeroed.
            if (OutputI > 0)
            {
                OutputI = 0;
                Fwk_cluster = 0;
            }
            else if (InputI < 0)
            {
                // The charge may not exceed what the cluster offers: a request of -80 A against
                // -60 A available is cut to -60 A and the battery side is recomputed.
                if (-OutputI > -InputI)
                {
                    OutputI = InputI;
                }

                // Same load fraction as above; the voltage factor is left out because it cancels.
                P = OutputI / AnzahlWR.Value / Imax.Value;
                X = OutputI * UPluspol;
                I = X * KennlinieWR.GetY(Math.Abs(P));
                Fwk_cluster = I / Umon;
            }

            // Example: ILadeMax 50 with 3 inverters floors the battery current at -150 A, and the
            // cluster side is recomputed from that value.
            if (Fwk_cluster < -ILadeMax.Value * AnzahlWR.Value)
            {
                Fwk_cluster = -ILadeMax.Value * AnzahlWR.Value;

                I = Fwk_cluster * Umon;
                P = I / AnzahlWR.Value / (Imax.Value * UPluspol);
                X = I * (1 / KennlinieWR.GetY(Math.Abs(P)));
                OutputI = X / UPluspol;
            }
            // Returned unclamped and published as ILade_soll by the caller.
            return Icluster_soll;

            #endregion
        }

        /// <summary>
        /// Decides whether the condition for entering a stage holds; stages without a case return
        /// false.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool IsNextLoadLevel(Ladestrategie StufeN)
        {
            switch (StufeN)
            {
                case Ladestrategie.Boost:
                    return SOC.Value > 0.7;
                case Ladestrategie.Full:
                    // Days since Full last ended: with FullEnde at 0 and time 864000 s this is 10,
                    // so Zyklus2 = 7 allows Full.
                    return ((info.SimulationTime - FullEnde.Value) / 3600.0 / 24.0) > Zyklus2.Value;
                case Ladestrategie.Equalizing:
                    return ((info.SimulationTime - EqualizingEnde.Value) / 3600.0 / 24.0) > Zyklus3.Value;
                case Ladestrategie.Float:
                    // Float continues only with SOC above 0.7 and less than 0.3 SOC lost while
                    // discharging since the counters were reset.
                    return SOC.Value > 0.7 && KumulierteEntladungbeiFloat.Value < 0.3;
            }
            return false;
        }

        /// <summary>
        /// A stage ends once its accumulated charge time exceeds its TLade parameter; other stages
        /// never time out here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private bool HasToSwitchBackToLowerStage(Ladestrategie StufeN)
        {
            switch (StufeN)
            {
                case Ladestrategie.Boost:
                    return SummeLadeZeit.Value > TLade1.Value;
                case Ladestrategie.Full:
                    return SummeLadeZeit.Value > TLade2.Value;
                case Ladestrategie.Equalizing:
                    return SummeLadeZeit.Value > TLade3.Value;
            }
            return false;
        }

        /// <summary>
        /// Advances the charge stage once per step. The blocks are separate ifs, so one call can
        /// move through several stages, e.g. 0 to 1 and straight on to 4. It then halves the charge
        /// time when charging resumes after a discharge deeper than 1 percent.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SOCUSummenZeit()
        {
            // The flag is consumed here, so discharge is only detected on the first stage decision
            // after it was set.
            bool wasSwitchedToEntladen = SwitchedToEntladen.Value;
            SwitchedToEntladen.Value = false;
            Ladestrategie previousStage = (Ladestrategie)this.ladestrategie.Value;
            #region  Switch between stages

            // After a discharge the cluster stays in stage 0 for this step; otherwise boost starts
            // once SOC exceeds 0.7.
            if (this.ladestrategie.Value == 0) //entladung
            {

                if (wasSwitchedToEntladen)
                {
                    this.ladestrategie.Value = 0;
                    return;
                }
                else
                {
                    if (IsNextLoadLevel(Ladestrategie.Boost))
                    {
                        SetStageSwitchTime();
                        this.ladestrategie.Value = 1;
                    }
                    else
                    {
                        this.ladestrategie.Value = 0;
                        return;
                    }
                }
            }

            // Full or Equalizing take priority once their day intervals have passed; otherwise
            // Boost runs until TLade1 is exceeded and then drops to Float with the counters reset.
            if (this.ladestrategie.Value == 1) //boost
            {
                if (wasSwitchedToEntladen) // Set new TimeSwitch when Entladen was Switched to Ladung
                {
                    if (IsNextLoadLevel(Ladestrategie.Boost))
                    {
                        SetStageSwitchTime();
                        this.ladestrategie.Value = 1;
                    }
                    else
                    {
                        this.ladestrategie.Value = 0;
                        return;
                    }
                } 
                // Reached with wasSwitchedToEntladen false when coming from stage 0, because that
                // path returns early otherwise.
                if (IsNextLoadLevel(Ladestrategie.Full))
                {
                    this.ladestrategie.Value = 2;
                }
                else
                {
                    if (IsNextLoadLevel(Ladestrategie.Equalizing))
                    {
                        this.ladestrategie.Value = 3;
                    }
                    else
                    {
                        if (HasToSwitchBackToLowerStage(Ladestrategie.Boost))
                        {
                            StageSwitchEndVars(Ladestrategie.Boost);
                            this.ladestrategie.Value = 4;
                        }
                        else
                        {
                            this.ladestrategie.Value = 1;
                        }
                    }
                }
            }
            // Even after stage 1 is assigned following a discharge, the checks below still run and
            // assign this block's final stage.
            if (this.ladestrategie.Value == 2) //Full
            {
                if (wasSwitchedToEntladen) // Set new TimeSwitch when Entladen was Switched to Ladung
                {
                    if (IsNextLoadLevel(Ladestrategie.Boost))
                    {
                        this.ladestrategie.Value = 1;
                    }
                    else
                    {
                        this.ladestrategie.Value = 0;
                        return;
                    }
                }
                if (IsNextLoadLevel(Ladestrategie.Equalizing))
                {
                    this.ladestrategie.Value = 3;
                }
                else
                {
                    if (HasToSwitchBackToLowerStage(Ladestrategie.Full))
                    {
                        StageSwitchEndVars(Ladestrategie.Full);
                        this.ladestrategie.Value = 4;
                    }
                    else
                    {
                        if (wasSwitchedToEntladen) // Set new TimeSwitch when Entladen was Switched to Ladung
                        {
                            SetStageSwitchTime();
                        }
                        this.ladestrategie.Value = 2;
                    }
                }
            }
            // Equalizing only times out to Float; as in stage 2, the stage 1 assignment after a
            // discharge is overwritten by the checks that follow.
            if (this.ladestrategie.Value == 3) //Equalizing
            {
                if (wasSwitchedToEntladen) // Set new TimeSwitch when Entladen was Switched to Ladung
                {
                    if (IsNextLoadLevel(Ladestrategie.Boost))
                    {
                        this.ladestrategie.Value = 1;
                    }
                    else
                    {
                        this.ladestrategie.Value = 0;
                        return;
                    }
                }
                if (HasToSwitchBackToLowerStage(Ladestrategie.Equalizing))
                {
                    StageSwitchEndVars(Ladestrategie.Equalizing);
                    this.ladestrategie.Value = 4;
                }
                else
                {
                    if (wasSwitchedToEntladen)// Set new TimeSwitch when Entladen was Switched to Ladung
                    {
                        SetStageSwitchTime();
                    }
                    this.ladestrategie.Value = 3;
                }
            }
            // Float persists while IsNextLoadLevel(Float) holds; otherwise SOC above 0.7 restarts
            // Boost and anything else returns to discharge.
            if (this.ladestrategie.Value == 4) //Float
            {
                if (IsNextLoadLevel(Ladestrategie.Float))
                {
                    this.ladestrategie.Value = 4;
                }
                else
                {
                    if (IsNextLoadLevel(Ladestrategie.Boost))
                    {
                        this.ladestrategie.Value = 1;
                    }
                    else
                    {
                        this.ladestrategie.Value = 0;
                    }
                }
            }
            #endregion
            // Example: 0.90 saved and 0.88 now gives 0.02 > 0.01, so the flag is set. After
            // StageSwitchEndVars the saved value is 0, so no flag can be set.
            if (SOCBeiSpannungsLadeEnde.Value - this.InSOC.OldValue > 0.01)
            {
                EntladungNachU0UnterbrechungMehrAls1Prozent.Value = true;
            }
            // The halving applies only when a discharge precedes the new stage, either flagged or
            // with stage 0 before this call.
            if (wasSwitchedToEntladen || (int)previousStage == 0)
            {
                // Check whether SOC was switched to Entladung
                if (Ladestrategien.IsUoLadung((Ladestrategie)ladestrategie.Value))
                {
                    // Example: 7200 s of accumulated charge time becomes 3600 s, so the stage
                    // resumes halfway instead of from the start.
                    if (EntladungNachU0UnterbrechungMehrAls1Prozent.Value)
                    {
                        //Entladung beim U0Ladung > 1 Prozent
                        SummeLadeZeit.Value = SummeLadeZeit.Value * 0.5;
                        EntladungNachU0UnterbrechungMehrAls1Prozent.Value = false;
                    }
                }
            }
        }

        /// <summary>
        /// Records the simulation time of a stage switch in StufenWechselZeit.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SetStageSwitchTime()
        {
            StufenWechselZeit = info.SimulationTime;
        }

        /// <summary>
        /// Closes a stage that timed out to Float: Full and Equalizing stamp their end time for the
        /// day-interval check, and every case resets the time, SOC and discharge counters.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void StageSwitchEndVars(Ladestrategie CurrentStage)
        {
            switch (CurrentStage)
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
        /// Returns the charging current for a stage, negative for charging. Bulk uses the full
        /// limit, Float a SOC-proportional trickle, and the other stages the first-step value of an
        /// exponential charge that would bring SOC to the stage's target within its TLade time.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double SolarLadung(Ladestrategie Ladestufe, double Uplus, double Uzw, double ILadeMaximum, double KpBat, double SOCOld, double TLade1, double TLade2, double TLade3, double Schrittweise)
        {
            #region SolarLadung

            double IboostMax = ILadeMaximum; // [A]

            double I;

            // With too low a charge voltage nothing is charged: Uplus 56 and Uzw 85 give 84 - 85 <
            // 0, so 0 is returned.
            if ((1.5 * Uplus - Uzw) < 0)
            {
                return 0;
            }
            else
            {
                switch (Ladestufe)
                {
                    case Ladestrategie.BulkPhase:
                        {
                            I = -IboostMax;
                            break;
                        }
                    case Ladestrategie.Float:
                        {
                            // Example: SOCOld 0.9, KpBat 100 and a 60 s step give -0.9 x 0.02 x
                            // 100 / 60 = -0.03.
                            I = (-1) * SOCOld * 0.02 * KpBat / Schrittweise; //float ladung
                            break;
                        }
                    default:
                        {
                            // Target SOC and duration default to 0.7 and 0 when the stage matches
                            // none of the inner cases.
                            double StartVarU = 0.693147181; //ln(2)
                            double StartVaru = 1;
                            double SOCEnde = 0.7;
                            double tDelta_h = 0;
                            switch (Ladestufe)
                            {
                                case Ladestrategie.Boost:
                                    {
                                        SOCEnde = 0.88;
                                        tDelta_h = TLade1 / 3600;
                                        break;
                                    }
                                case Ladestrategie.Full:
                                    {
                                        SOCEnde = 0.96;
                                        tDelta_h = TLade2 / 3600;
                                        break;
                                    }
                                case Ladestrategie.Equalizing:
                                    {
                                        SOCEnde = 1;
                                        tDelta_h = TLade3 / 3600;
                                        break;
                                    }
                            }
                            // Example Boost: SOC 0.78, KpBat 100, TLade1 3600 s give tDelta_h 1
                            // and exp(-ln2) - 1 = -0.5, so 0.1 x 100 x 0.693 / -0.5 = -13.86. A
                            // SOC above the target yields a positive value, which
                            // Strom_pro_Cluster zeroes.
                            double ImaxSOCLadung = (SOCEnde - SOC.Value) * KpBat * StartVarU / (StartVaru * (Math.Exp((-StartVarU / StartVaru) * tDelta_h) - 1)); //SOC - Ladung
                            double Tx = 0;
                            // Tx is 0, so the exponential factor is 1 and the current equals
                            // ImaxSOCLadung.
                            I = ImaxSOCLadung * Math.Exp((-Tx) * StartVarU / StartVaru);
                            break;
                        }
                }
                return I;
            }
            #endregion
        }

        /// <summary>
        /// Limits the discharge current per inverter through the overload state machine and
        /// converts it across the efficiency curve. Schrittweite is the time left to the next
        /// overload boundary; trigger is set when the current step would overrun it.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void Eingangsstrom_pro_Cluster(double InputI, out double OutputI, out double Fwk_cluster, double Umon, double UPluspol, out Boolean trigger, out double Schrittweite)
        {

            #region Parameter, Berechnungen

            double I = 0;
            // All limits below are per inverter, so the cluster request is split first.
            double Iin = InputI / AnzahlWR.Value;
            trigger = false;
            Schrittweite = 0;

            double IMaxDynamich = Imax.Value;
            // The Umon factors cancel, leaving the maximum battery power divided by UPluspol as a
            // current.
            double IMaxSatcon = InPMaxBat.OldValue / UPluspol * Umon / Umon;
            // A non-positive battery power maximum leaves the parameter limits unchanged.
            IMaxDynamich = IMaxSatcon > 0 ? Math.Min(IMaxDynamich, IMaxSatcon) : IMaxDynamich;
            double IMax30Dynamisch = IMaxSatcon > 0 ? Math.Min(Imax30.Value, IMaxSatcon) : Imax30.Value;
            #region statemachine BattWRBetrieb

            // Example: trigger at 1000 s and Erholungszeit 60 min reset the state after 1000 + 90
            // x 60 = 6400 s.
            if (BattWRBetrieb.Value != 0)
            {
                if (info.SimulationTime > (UeberlastTrigger.Value + ((Erholungszeit.Value + 30) * 60)))
                    BattWRBetrieb.Value = 0;
            }
            // A fresh overload starts the 30-minute window at Imax30 and asks for a step of at
            // most 1800 s.
            if (BattWRBetrieb.Value == 0)
            {
                if (Iin > IMaxDynamich) // imax
                {
                    BattWRBetrieb.Value = 1;
                    UeberlastTrigger.Value = info.SimulationTime;
                    I = Math.Min(Iin, IMax30Dynamisch);
                    Schrittweite = 30 * 60;

                    if (info.StepSize > Schrittweite)
                        trigger = true;
                }
                else
                {
                    I = Iin;
                }
            }
            else if (BattWRBetrieb.Value == 1)
            {
                // Inside the window the raised limit applies; dropping below the limit early moves
                // straight to recovery.
                if (info.SimulationTime < (UeberlastTrigger.Value + 30 * 60))
                {
                    if (Iin > IMaxDynamich)
                    {
                        I = Math.Min(Iin, IMax30Dynamisch);
                    }
                    else
                    {
                        I = Iin;
                        BattWRBetrieb.Value = 2;
                    }
                }
                else
                {
                    // Once the window ends, excess current is capped at the dynamic limit for the
                    // rest of the recovery time.
                    BattWRBetrieb.Value = 2;

                    if (Iin > IMaxDynamich)
                    {
                        I = IMaxDynamich;
                        Schrittweite = UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60 - info.SimulationTime;

                        if (info.StepSize > Schrittweite)
                            trigger = true;
                    }
                    else
                    {
                        I = Iin;
                    }
                }
            }
            else if (BattWRBetrieb.Value == 2)
            {
                // During recovery the cap is the plain Imax parameter, without the battery power
                // limit.
                if (info.SimulationTime < (UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60))
                {
                    if (Iin > Imax.Value)
                    {
                        I = Imax.Value;
                        Schrittweite = UeberlastTrigger.Value + (Erholungszeit.Value + 30) * 60 - info.SimulationTime;

                        if (info.StepSize > Schrittweite)
                            trigger = true;
                    }
                    else
                    {
                        I = Iin;
                    }
                }
                else
                {
                    // After recovery a new overload starts another 30-minute window, otherwise
                    // normal operation resumes.
                    if (Iin > Imax.Value) // imax
                    {
                        BattWRBetrieb.Value = 1;
                        UeberlastTrigger.Value = info.SimulationTime;
                        I = Math.Min(Iin, Imax30.Value);
                        Schrittweite = 30 * 60;

                        if (info.StepSize > Schrittweite)
                            trigger = true;
                    }
                    else
                    {
                        BattWRBetrieb.Value = 0;
                        I = Iin;
                    }
                }
            }

            #endregion

            // At exactly zero SOC nothing is drawn, whatever the overload state allows.
            if (SOC.Value == 0)
            {
                OutputI = 0;
            }
            else
            {
                OutputI = I * AnzahlWR.Value;
            }
            // Load fraction per inverter; the battery-side current is the cluster power divided by
            // the efficiency factor and the battery voltage.
            double TG = OutputI / AnzahlWR.Value / Imax.Value;
            double PU = OutputI * UPluspol;

            double XX = PU * (1 / KennlinieWR.GetY(TG));

            Fwk_cluster = XX / Umon;
            #endregion
        }

        /// <summary>
        /// Sets the protection level from SOC and returns a standby current in PbattNeu. It returns
        /// true only at the SOCStufe3 floor, which makes the caller redo the step.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private Boolean BattschonbetriebFunktion(out double PbattNeu, double Uplus)
        {
            Boolean trigger = false;
            // Checked first, so the floor wins over the windowed levels; the draw is then zero.
            if (SOC.Value <= SOCStufe3.Value)
            {
                Battschonbetrieb.Value = 3;
                PbattNeu = 0;
                trigger = true;
                Meldungen.Value = "Achtung: Cluster uberschreitet maximale DoD!";
            }
            else if (Stufe2.Check(SOC.Value))
            {
                // Level 2 is tested before level 1, so it wins when both SOC_Steuerung objects
                // accept the SOC.
                Battschonbetrieb.Value = 2;
                PbattNeu = P_StandBy.Value / Uplus;
            }
            else if (Stufe1.Check(SOC.Value))
            {
                Battschonbetrieb.Value = 1;
                PbattNeu = P_StandBy.Value / Uplus;
            }
            else
            {
                // Without protection the no-load power becomes the current passed back.
                Battschonbetrieb.Value = 0;
                PbattNeu = P_OhneLast.Value / Uplus;
            }
            return trigger;
        }

        #region Statemachine Versuch

        /// <summary>
        /// First pass: read setpoint and voltage, choose charge or discharge, publish outputs and
        /// advance loop. Second pass: read SOC and battery power, derive the actual current and
        /// reset loop. Either pass returns Stay while its inputs are missing.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.Stay;
            Boolean changeNextStepSizeToModellStepSize = false;
            Boolean changeCurrentStepSize = false;
            double Icluster_ist, SchrittErsteBerechnungME;
            double LoadCurrentSetpoint = 0;
            double DoubleTheWatt = 0;
            double IistUeberHier;
            double Udiff;
            double Ipvs;
            // loop is not declared in this class; it is incremented after the first pass and set
            // to 0 after the second.
            switch (loop)
            {
                case 0:
                    if (
                        !InIcluster_soll.NewValueAvailable ||
                        !InUcluster.NewValueAvailable)
                    {
                        break;
                    }

                    // Kept in the field so the second pass can compare the actual current with it.
                    Icluster_soll = InIcluster_soll.NewValue;
                    double Umon = InUcluster.NewValue;
                    Meldungen.Value = string.Empty;
                    // Battery-side voltage from the previous step; both helpers receive it as Umon
                    // and the cluster voltage as UPluspol.
                    Ipvs = InUbatt.OldValue;
                    // Statemachine - priorität hoch -- überschreibt modus 0-1-2 wenn nötig
                    if (Battschonbetrieb.Value == 0)
                    {
                        // The stage machine runs before the setpoint is inspected, so it sees the
                        // SwitchedToEntladen value left by the previous step.
                        SOCUSummenZeit();
                        // Parsed as setpoint >= 0 and (no generator, or generator present and
                        // previous output stage not a Uo stage).
                        if (Icluster_soll >= 0 && (!Ladestrategien.IsUoLadung((Ladestrategie)OutLoadStrategy.OldValue) && GeneratorVorhanden.Value || !GeneratorVorhanden.Value))
                        {
                            // On the first discharge step, stages 2 and 3 save the SOC for the
                            // 1-percent check, boost drops its charge time, and the flag tells the
                            // next stage decision that discharge happened.
                            if (!SwitchedToEntladen.Value)
                            {
                                if (ladestrategie.Value == 2 || ladestrategie.Value == 3)
                                {
                                    SOCBeiSpannungsLadeEnde.Value = SOC.Value;
                                }
                                if (ladestrategie.Value == 1)
                                {
                                    SummeLadeZeit.Value = 0;
                                }
                                SwitchedToEntladen.Value = true;
                            }

                            // For the discharge path the protection level is evaluated every step,
                            // and only level 0 lets current through the inverters.
                            changeCurrentStepSize = BattschonbetriebFunktion(out SchrittErsteBerechnungME, Umon);
                            if (Battschonbetrieb.Value == 0)
                            {
                                // The out value receiving Schrittweite is used as the requested
                                // step size when the overload boundary falls inside this step.
                                Eingangsstrom_pro_Cluster(Icluster_soll, out Icluster_ist, out SchrittErsteBerechnungME, Ipvs, Umon, out changeNextStepSizeToModellStepSize, out DoubleTheWatt);
                            }
                            else
                            {
                                Icluster_ist = 0;
                            }
                            // Adds the SOC drop between the last published SOC and the stored one
                            // to the float discharge counter.
                            KumulierteEntladungbeiFloat.Value += OutSOC.OldValue - SOC.Value;
                            LadestrategieLogger.Value = "Entladung";
                        }
                        else
                        {
                            // Negative setpoints, and non-negative ones that do not qualify for
                            // discharge, take the charging path.
                            LoadCurrentSetpoint = Strom_pro_Cluster(Icluster_soll, out Icluster_ist, out SchrittErsteBerechnungME, Ipvs, Umon);
                            LadestrategieLogger.Value = this.ladestrategie.Value.ToString();
                        }
                    }
                    else
                    {
                        // While protection is active no current flows; the level is re-evaluated
                        // and level 2 may be released below.
                        Icluster_ist = 0;
                        changeCurrentStepSize = BattschonbetriebFunktion(out SchrittErsteBerechnungME, Umon);
                        if (Battschonbetrieb.Value == 2)
                        {
                            // Example: last check at 0 s releases level 2 at 7200 s or later, and
                            // only if the setpoint is negative.
                            if (info.SimulationTime - Stufe2LastCheck.Value >= 2 * 60 * 60) //2h zyklus
                            {
                                Stufe2LastCheck.Value = info.SimulationTime;
                                if (Icluster_soll < 0)
                                {
                                    Battschonbetrieb.Value = 0;
                                }
                            }
                        }
                    }

                    // Stays 0 on the discharge and protection paths.
                    ILade_soll.NewValue = LoadCurrentSetpoint;
                    // Efficiency at the chosen current's load fraction, used by the second pass to
                    // convert battery power back to cluster current.
                    Fwk_cluster = KennlinieWR.GetY(Math.Abs(Icluster_ist / AnzahlWR.Value / Imax.Value));
                    // Battery-side current times battery voltage, with the sign flipped.
                    OutPbatt.NewValue = -SchrittErsteBerechnungME * Ipvs;
                    OutLoadStrategy.NewValue = ladestrategie.Value;

                    loop += 1;

                    // Reaching the SOC floor takes precedence over a step-size request.
                    if (changeCurrentStepSize)
                    {
                        status = SimulationStatus.ReDo;
                    }
                    else if (changeNextStepSizeToModellStepSize)
                    {
                        requestedStepSize = DoubleTheWatt;
                        status = SimulationStatus.Request;
                    }
                    else
                    {
                        status = SimulationStatus.GoOn;
                    }
                    break;

                case 1: // komplexer Zugriff

                    if (
                        !InSOC.NewValueAvailable ||
                        !InPBat.NewValueAvailable)
                    {
                        break;
                    }

                    // Actual cluster current from the reported battery power, the stored
                    // efficiency and the cluster voltage.
                    IistUeberHier = -InPBat.NewValue * Fwk_cluster;
                    Icluster_ist = IistUeberHier / InUcluster.NewValue;
                    // Example: setpoint -10 and computed -10.005 deviate by 0.0005 < 0.001, so -10
                    // is used. A zero setpoint makes the quotient infinite or NaN, the test fails
                    // and the computed value stays.
                    Udiff = Math.Abs((Icluster_ist - Icluster_soll) / Icluster_soll); // normierte Abweichung vom Sollwert
                    if (Udiff < 0.001)
                    {
                        Icluster_ist = Icluster_soll;
                    }
                    OutIcluster_ist.NewValue = Icluster_ist;
                    // During discharge this adds the SOC drop reported in this step to the float
                    // discharge counter.
                    if (SwitchedToEntladen.Value)
                    {
                        KumulierteEntladungbeiFloat.Value += SOC.Value - InSOC.NewValue;
                    }
                    // The stored SOC is overwritten only here, so the first pass always decides on
                    // the SOC from the end of the previous step.
                    SOC.Value = InSOC.NewValue;
                    OutSOC.NewValue = InSOC.NewValue;
                    loop = 0;
                    status = SimulationStatus.ComplexAccess;
                    break;
            }

            return status;
        }

        /// <summary>
        /// Builds the efficiency spline and the protection windows from the parameters and resets
        /// the stage, overload and protection states; it must run before the first
        /// SimulateTimeStep.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();
            // Auslastung_x and WK_y give the spline's x and y points in matching order.
            KennlinieWR = new Spline(Auslastung_x.Value, WK_y.Value);
            ladestrategie.Value = 0;
            BattWRBetrieb.Value = 0;
            Battschonbetrieb.Value = 0;
            // Starts from the output port's previous SOC, which the first pass also uses for the
            // float discharge counter.
            SOC.Value = this.OutSOC.OldValue;

            // Times are always passed in ascending order; when the start is later than the end,
            // the two SOC threshold pairs swap places to match.
            if (T1Stufe1.Value > T2Stufe1.Value)
                Stufe1 = new SOC_Steuerung(T2Stufe1.Value, T1Stufe1.Value, 0.05, 0, SOCStufe1.Value + 0.05, SOCStufe1.Value, info);
            else
                Stufe1 = new SOC_Steuerung(T1Stufe1.Value, T2Stufe1.Value, SOCStufe1.Value + 0.05, SOCStufe1.Value, 0.05, 0, info);
            if (T1Stufe2.Value > T2Stufe2.Value)
                Stufe2 = new SOC_Steuerung(T2Stufe2.Value, T1Stufe2.Value, 0.05, 0, SOCStufe2.Value + 0.05, SOCStufe2.Value, info);
            else
                Stufe2 = new SOC_Steuerung(T1Stufe2.Value, T2Stufe2.Value, SOCStufe2.Value + 0.05, SOCStufe2.Value, 0.05, 0, info);

            // Indexed by the stage number in Strom_pro_Cluster, so it needs one entry for each of
            // the stages 0 to 4.
            LadeSpannungenAbsteigend = new double[5];
            LadeSpannungenAbsteigend[0] = 0;
            LadeSpannungenAbsteigend[1] = ULade1.Value;
            LadeSpannungenAbsteigend[2] = ULade2.Value;
            LadeSpannungenAbsteigend[3] = ULade3.Value;
            LadeSpannungenAbsteigend[4] = ULadeFloat.Value;
        }


        #endregion
    }
}
