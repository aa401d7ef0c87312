/*
 * Subtracts one energy input from another each step and writes Minuend minus Subtrahend to an
 * energy output; the result is negative when the subtrahend is larger.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    public class SubtraktionEnergy : Component
    {
        #region Definition of Parameters
        #endregion

        #region Definition of in- and output ports
        /// <summary>
        /// Port that represents Energy as input.
        /// </summary>
        public Port<double> Minuend;
        public Port<double> Subtrahend;
        /// <summary>
        /// The output is a SumPort, while both inputs are plain ports; all three use the energy
        /// context.
        /// </summary>
        public SumPort Differenz;
        #endregion

        #region Implementation of interface

        public SubtraktionEnergy(string name, SimulationInfo info)
            : base(name, info)
        {
            Minuend = new Port<double>(this, "Minuend", info, EnergyContext.Instance, PortClassification.Input);
            Subtrahend = new Port<double>(this, "Subtrahend", info, EnergyContext.Instance, PortClassification.Input);
            Differenz = new SumPort(this, "Difference", info, EnergyContext.Instance, PortClassification.Output);
        }

        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Waits for both operands; until then TimestepUnprocessed is returned and Differenz
            // receives no new value.
            if (!(Minuend.NewValueAvailable && Subtrahend.NewValueAvailable)) return SimulationStatus.TimestepUnprocessed; 
            Differenz.NewValue = Minuend.NewValue - Subtrahend.NewValue;
            return SimulationStatus.Successful;
        }
        #endregion
    }
}
