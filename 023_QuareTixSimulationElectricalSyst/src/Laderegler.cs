/*
 * Models a charge controller that passes one voltage out to its line sub-components and returns
 * their combined current, capped by a limit. Pass 0 waits for the voltage and capacitance inputs
 * and copies the voltage to every line. Pass 1 sums the lines' currents, applies the cap in
 * Max_icgrenz and reports the result. The line list comes from Initialise.
 */
using System.Collections.Generic;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    public class Laderegler : Component
    {
        public Parameter<double> Ladekoeffizient;

        List<Leitung> leitung;

        double ueg = 0;
        double iStrommess = 0;
        double iLadeRegler_akt = 0;
        double interrupt = 0;

        public Port<double> InU;
        public Port<double> OutI;
        public Port<double> InC;

        #region Constructors

        public Laderegler(string name, SimulationInfo info)
            : base(name, info)
        {
            leitung = new List<Leitung>();

            this.InU = new Port<double>(this, "Anschluss Ueg", info, VoltageContext.Instance, PortClassification.Input);
            this.InC = new Port<double>(this, "Anschluss Cn/2", info, Capacitance.Instance, PortClassification.Input);
            this.OutI = new Port<double>(this, "Anschluss Summe Strommessun", info, CurrentContext.Instance, PortClassification.Output);

            this.Ladekoeffizient = new Parameter<double>(this, "Ladekoeffizient");

        }

        #endregion

        /// <summary>
        /// Caps the summed current at Ladekoeffizient times the InC value. For example, a
        /// coefficient of 0.1 and 200 give a cap of 20, so 27 becomes 20 while 15 passes unchanged.
        /// Only the upper bound is applied.
        /// </summary>
        void Max_icgrenz()
        {
            if (iLadeRegler_akt > (Ladekoeffizient.Value * interrupt))
            { iStrommess = Ladekoeffizient.Value * interrupt; }
            else
            { iStrommess = iLadeRegler_akt; }
        }
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            SimulationStatus status = SimulationStatus.ComponentInProgress;
            switch (this.loop)
            {
                case 0:
                    if (InU.NewValueAvailable && InC.NewValueAvailable)
                    {
                        this.ueg = InU.NewValue;
                        this.interrupt = InC.NewValue;
                        for (int r = 0; r < this.leitung.Count; r++)
                        { this.leitung[r].OutU.NewValue = this.ueg; }
                        loop++;
                        status = SimulationStatus.MoreIterationNeeded;
                    }
                    break;
                case 1:
                    bool bHasNewValues = true;
                    // The sum is restarted from 0 on each attempt, so a retry after a missing
                    // current starts from zero.
                    iLadeRegler_akt = 0;
                    for (int zca = 0; zca < this.leitung.Count; zca++)
                    {
                        if (leitung[zca].InI.NewValueAvailable)
                        { iLadeRegler_akt += leitung[zca].InI.NewValue; }
                        else
                        { bHasNewValues = false; break; }

                    }
                    if (bHasNewValues)
                    {
                        Max_icgrenz();
                        this.OutI.NewValue = iStrommess;
                        // Returns to pass 0 for the next time step.
                        loop = 0;
                        status = SimulationStatus.SumNeeded;
                    }
                    break;
            }
            return status;

        }

        protected override void Initialise()
        {
            base.Initialise();
            foreach (SubComponent Sub in this.SubComponents)
            {
                // This is an exact type test, so only Leitung instances themselves are collected,
                // in sub-component order.
                if (Sub.GetType() == typeof(Leitung))
                    this.leitung.Add((Leitung)Sub);
            }
        }


    }
}
