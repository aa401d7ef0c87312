using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems {
    /// <summary>
    /// Distributor which passes the input voltage to all connected cables and sums up their currents and losses.
    /// </summary>
    public class Verteiler : QuareTix.Simulation.Component {
        #region variables

        /// <summary>
        /// Filled by Initialise with the direct subcomponents whose exact type is Leitung.
        /// </summary>
        List<Leitung> Leitungen;
        double[] Uc;
        double U0;
        double I;

        #endregion variables

        #region Ports

        /// <summary>
        /// input port for the voltage; has to be set from extern
        /// </summary>
        public Port<System.Double> InU0;

        /// <summary>
        /// Output port for the current.
        /// </summary>
        public AveragePort OutI0;

        /// <summary>
        /// Port for the losses on the cables
        /// </summary>
        public SumPort E;

        #endregion Ports
        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Verteiler(string name, SimulationInfo info)
            : base(name, info) {
            Leitungen = new List<Leitung>();

            InU0 = new Port<double>(this, "Spannung Eingang", info, VoltageContext.Instance, PortClassification.Input);

            OutI0 = new AveragePort(this, "Strom Ausgang", info, CurrentContext.Instance, PortClassification.Output);

            E = new SumPort(this, "Verluste", info, EnergyContext.Instance, PortClassification.Output);
        }
        #endregion Constructors

        #region main methods
        /// <summary>
        /// Calculation of cable losses based on input voltage and cables
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize) {
            // The default status is returned while this component still waits for inputs.
            SimulationStatus ret = default(SimulationStatus);

            // loop splits one time step into two passes. Pass 0 pushes the voltage down to the
            // cables, and pass 1 collects their currents. Pass 1 runs only after the Recalculate
            // that pass 0 requests.
            switch (loop) {
                case 0:
                    // Without a new voltage, loop stays 0 and nothing is written, so the step is
                    // retried.
                    if (InU0.NewValueAvailable) {
                        U0 = InU0.NewValue;
                        for (int i = 0; i < Leitungen.Count; i++) {
                            Leitungen[i].OutU.NewValue = U0;
                        }
                        loop++;
                        ret = SimulationStatus.Recalculate;
                    }
                    break;
                // If any cable has no new current yet, loop stays 1 and the default status is
                // returned. The whole sum is then rebuilt on the next call, so no partial total is
                // kept.
                case 1:
                    bool check = true;
                    I = 0;
                    for (int i = 0; i < Leitungen.Count; i++) {
                        if (Leitungen[i].InI.NewValueAvailable) {
                            I += Leitungen[i].InI.NewValue;
                        } else {
                            check = false;
                            break;
                        }
                    }
                    if (check) {
                        // Energy is current times voltage times step length. For example, 5 A *
                        // 230 V * 60 s gives 69000.
                        E.NewValue = I*U0*info.StepSize;
                        OutI0.NewValue = I;                  
                        // Resetting to 0 makes the next time step start by waiting for a fresh
                        // voltage.
                        loop = 0;
                        ret = SimulationStatus.OK;
                    }
                    break;
            }
            return ret;
        }
        #endregion main methods

        #region aux methods

        /// <summary>
        /// Collects all cables among the subcomponents
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise() {
            base.Initialise();
            Uc = new double[Leitungen.Count];
            foreach (SubComponent child in this.SubComponents) {
                // This is an exact type match, so classes derived from Leitung are not collected.
                if (child.GetType() == typeof(Leitung)) {
                    Leitungen.Add((Leitung)child);
                }
            }
        }
        #endregion aux methods
    }
}
