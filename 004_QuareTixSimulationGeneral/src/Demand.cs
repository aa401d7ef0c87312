/*
 * Outputs demand from a step-function time series as the time-weighted mean over each simulation
 * step. The index of the current breakpoint is kept in aktuellerIndex across steps, and a step
 * that would cross more than one breakpoint is shortened.
 */
using System;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class Demand : Component
    {
        public ParameterArray<double> ZeitReihe;
        public ParameterArray<double> demand;
        public StateVariable<int> aktuellerIndex;
        public AveragePort demandOut;

        public Demand(string name, SimulationInfo info)
            : base(name, info)
        {
            ZeitReihe = new ParameterArray<double>(this, "ZeitReihe", QuareTix.Simulation.TimeContext.Instance);
            demand = new ParameterArray<double>(this, "demand");
            aktuellerIndex = new StateVariable<int>(this, "aktuellerIndex", info);
            demandOut = new AveragePort(this, "demandOut", info, PortClassification.Offer);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            double t = info.SimulationTime;
            double tnew = info.SimulationTime + info.StepSize;
            // Step lies wholly before the first breakpoint, so the first value holds.
            if (t < ZeitReihe[0] && tnew <= ZeitReihe[0])
            {
                demandOut.NewValue = demand[0];
                return SimulationStatus.Done;
            }
            int index_1 = this.aktuellerIndex.Value;
            // Last breakpoint reached: its value holds for all later time.
            if (aktuellerIndex.Value + 1 == ZeitReihe.Value.Length)
            {
                demandOut.NewValue = demand[aktuellerIndex.Value];
                return SimulationStatus.Done;
            }
            int index1 = this.aktuellerIndex.Value;
            // Moves past every breakpoint before tnew, stopping at the last index so
            // ZeitReihe[index + 1] stays in range.
            while (ZeitReihe[aktuellerIndex.Value + 1] < tnew)
            {
                aktuellerIndex.Value = aktuellerIndex.Value + 1;
                if (aktuellerIndex.Value + 1 == ZeitReihe.Value.Length) break;
            }
            if (index_1 == aktuellerIndex.Value)
            {
                demandOut.NewValue = demand[aktuellerIndex.Value];
                return SimulationStatus.Done;
            }
            // Step spans two or more breakpoints: shrink it to end at the next one and restore the
            // index so the retry starts from the same place.
            if (aktuellerIndex.Value > index1 + 1)
            {
                requestedStepSize = ZeitReihe[index1 + 1] - t;
                aktuellerIndex.Value = index_1;
                return SimulationStatus.StepSizeChanged;
            }
            // Example: ZeitReihe {0,10,20}, demand {2,4,6}, index 0, t=5, StepSize=10; the index
            // moves to 1, r = 2*5 + 4*5 = 30, the output is 3, and the next step requested is 10.
            double r = demand[index_1] * Math.Abs(ZeitReihe[index_1 + 1] - t);
            for (int i = index_1 + 1; i < aktuellerIndex.Value; i++)
            {
                r = r + demand[i] * Math.Abs(ZeitReihe[i + 1] - ZeitReihe[i]);
            }
            r = r + demand[aktuellerIndex.Value] * Math.Abs(tnew - ZeitReihe[aktuellerIndex.Value]);
            r = r / info.StepSize;
            demandOut.NewValue = r;
            if (index1 + 2 < ZeitReihe.Value.Length)
            {
                requestedNextStepSize = ZeitReihe[index1 + 2] - ZeitReihe[index1 + 1];
            }
            return SimulationStatus.Done;
        }
    }
}
