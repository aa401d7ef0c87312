/*
 * Turns a sampled power series into a load current for each simulation step, averaging the power
 * over the step's time window. ZeitReihe holds the sample times and verbrauch the power value that
 * holds from each sample time onward. aktuellerIndex tracks the current sample interval across
 * steps. When a step spans more than two intervals, or the first step is longer than the sample
 * spacing, the step is rejected and retried with the interval length. Initialise must run first,
 * and the series needs at least two samples.
 */
using QuareTix.Simulation;
using System;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// A VerbraucherZeitreiheP component
    /// </summary>
    public class VerbraucherZeitreiheP : Component
    {
        /// <summary>
        /// Spacing of the first two samples, assumed to be the length of every interval while
        /// advancing the index.
        /// </summary>
        private double zeitreihenSchritt;

        #region Parameters
        public ParameterArray<double> ZeitReihe;
        public ParameterArray<double> verbrauch;
        #endregion

        #region InPorts
        public Port<double> InU;
        #endregion

        #region OutPorts
        public Port<double> OutI;
        public SumPort E;
        public AveragePort P;
        #endregion

        #region State Variables
        /// <summary>
        /// Sample interval in which the previous accepted step ended; it is reset if a step is
        /// rejected.
        /// </summary>
        public StateVariable<int> aktuellerIndex;
        #endregion

        /// <summary>
        /// Initializes a new instance of the VerbraucherZeitreiheP class
        /// </summary>
        /// <param name="name">Circuit name</param>
        /// <param name="info">Simulation info</param>
        public VerbraucherZeitreiheP(string name, SimulationInfo info)
            : base(name, info)
        {
            #region Parameter
            this.ZeitReihe = new ParameterArray<double>(this, "Zeitreihe", TimeContext.Instance);
            this.verbrauch = new ParameterArray<double>(this, "Verbraucher", PowerContext.Instance);
            #endregion

            #region State Variables
            this.aktuellerIndex = new StateVariable<int>(this, "aktuellerIndex", info);
            #endregion

            #region InPorts
            this.InU = new Port<double>(this, "InU", info, VoltageContext.Instance, PortClassification.Conveyor);
            #endregion

            #region OutPorts
            this.OutI = new Port<double>(this, "OutI", info, CurrentContext.Instance, PortClassification.Cell);
            this.E = new SumPort(this, "E", info, EnergyContext.Instance, PortClassification.Cell);
            this.P = new AveragePort(this, "P", info, PowerContext.Instance, PortClassification.Cell);
            #endregion
        }

        /// <summary>
        /// Simulates a single time step of the component
        /// </summary>
        /// <param name="requestedStepSize">The requested step size for this simulation step.
        /// Enter null if the time step has no restrictions.
        /// If non-null the step return value is SimulationStatus.RepeatStepWithNewStepSize</param>
        /// <param name="requestedNextStepSize">The requested next step size for the next simulation step.
        /// Enter null if the time step is unknown of if it has no restrictions.</param>
        /// <returns>Simulation status</returns>
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            if (!InU.NewValueAvailable)
            {
                return SimulationStatus.NotReady;
            }
            double spannung = InU.NewValue;

            int alteringangswert = aktuellerIndex.Value;

            double stromausgang;

            // The step covers the window [SimulationTime, SimulationTime + StepSize].
            double virtSindex = info.SimulationTime;
            double virtEindex = info.SimulationTime + info.StepSize;

            // A window ending at or before the first sample draws no power.
            if (virtSindex < ZeitReihe[0] && virtEindex <= ZeitReihe[0])
            {
                stromausgang = 0;
            }
            else
            {
                // Moves to the interval containing the window end, stopping at the last sample.
                while (ZeitReihe[aktuellerIndex.Value] + zeitreihenSchritt < virtEindex && (aktuellerIndex.Value + 1) < ZeitReihe.Value.Length)
                    aktuellerIndex.Value += 1;

                if (alteringangswert == aktuellerIndex.Value)
                {
                    stromausgang = verbrauch[aktuellerIndex.Value];
                }
                else
                {
                    // Time-weighted average over each interval touched. Example: times 0, 60, 120
                    // and window 30 to 90 give (v0·30 + v1·30) / 60.
                    stromausgang = verbrauch[alteringangswert] * Math.Abs(ZeitReihe[alteringangswert + 1] - virtSindex);
                    for (int z = alteringangswert + 1; z < aktuellerIndex.Value; z++)
                    {
                        stromausgang += verbrauch[z] * Math.Abs(ZeitReihe[z + 1] - ZeitReihe[z]);
                    }
                    stromausgang += verbrauch[aktuellerIndex.Value] * Math.Abs(virtEindex - ZeitReihe[aktuellerIndex.Value]);
                    stromausgang = stromausgang / info.StepSize;
                }
            }

            // A window spanning more than two intervals is rejected; the index is restored so the
            // retry starts from the same interval.
            if (aktuellerIndex.Value > alteringangswert + 1 || (info.SimulationTime == info.StartTime && info.StepSize > zeitreihenSchritt))
            {
                aktuellerIndex.Value = alteringangswert;
                // Retry with the length of the interval the window starts in.
                requestedStepSize = ZeitReihe[alteringangswert + 1] - ZeitReihe[alteringangswert];
                return SimulationStatus.RepeatStepWithNewStepSize;
            }

            // Current is average power divided by voltage; a zero voltage gives an infinite or NaN
            // double, not an exception.
            double strom = stromausgang / spannung;



            OutI.NewValue = strom;
            P.NewValue = stromausgang;
            // Energy for the step is average power times step length.
            E.NewValue = stromausgang * info.StepSize;

            if (alteringangswert + 2 < ZeitReihe.Value.Length)
            {
                // Proposes the next interval's length so steps follow the sample grid.
                requestedNextStepSize = ZeitReihe[alteringangswert + 2] - ZeitReihe[alteringangswert + 1];
            }

            return SimulationStatus.Ready;
        }

        /// <summary>
        /// Initializes the component for simulation.
        /// </summary>
        protected override void Initialise()
        {
            base.Initialise();

            this.zeitreihenSchritt = ZeitReihe[1] - ZeitReihe[0];
            // The cast applies before the division, so the division is integer: a start time of
            // 150 gives index 2.
            this.aktuellerIndex.Value = (int)info.StartTime / 60;
        }
    }
}
