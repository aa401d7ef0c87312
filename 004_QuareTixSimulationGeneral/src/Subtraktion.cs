/*
 * Subtracts Subtrahend from Minuend on each simulation step, once both inputs have new values, and
 * writes the difference to a SumPort output.
 */
using System.Runtime.CompilerServices;

using QuareTix.Simulation;

// Component: Subtraktion

namespace QuareTix.SimulationGeneral
{
    public class Subtraktion : Component
    {
        /// <summary>
        /// Both inputs are plain double ports in the unspecific context, so no unit is given for
        /// either.
        /// </summary>
        public Port<double> Minuend; // Unspecified
        public Port<double> Subtrahend; // Unspecified

        /// <summary>
        /// The result goes to a SumPort, unlike the plain Port&lt;double&gt; inputs.
        /// </summary>
        public SumPort Differenz; // Unspecified

        #region Initialisierung und Hauptschleife
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Subtraktion(string name, SimulationInfo info) : base(name, info)
        {

            // register ports
            this.Minuend = new Port<double>(this, Properties.Resources.Minuend, info, UnspecificContext.Instance, PortClassification.Input);
            this.Subtrahend = new Port<double>(this, Properties.Resources.Subtrahend, info, UnspecificContext.Instance, PortClassification.Input);

            this.Differenz = new SumPort(this, Properties.Resources.Differenzausgabe, info, UnspecificContext.Instance, PortClassification.Output);
        }

        /// <summary>
        /// Returns NotReady and leaves the output unwritten until both inputs are available. It
        /// then writes Minuend minus Subtrahend and returns OK.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // return when not all inputs are ready
            if (!this.Minuend.NewValueAvailable || !this.Subtrahend.NewValueAvailable) return SimulationStatus.NotReady;

            // send outputs    
            this.Differenz.NewValue = this.Minuend.NewValue - this.Subtrahend.NewValue;
            return SimulationStatus.OK;
        }
        #endregion
    }
}
