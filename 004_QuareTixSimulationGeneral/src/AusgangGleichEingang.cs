/*
 * Passes a double through unchanged: each time step the value at wertIn is written to wertOut, and
 * the step reports Invalid while no new input value is present.
 */
using QuareTix.Simulation;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Technisches Gegenstück zu Eingabeobjekt
    /// </summary>
    public class AusgangGleichEingang : Component
    {
        public Port<double> wertIn;
        public Port<double> wertOut;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public AusgangGleichEingang(string name, SimulationInfo info) : base(name, info)
        {
            wertIn= new Port<double>(this, "WertIn", info, UnspecificContext.Instance, PortClassification.Input);
            wertOut= new Port<double>(this, "WertOut", info, UnspecificContext.Instance, PortClassification.Output);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {

            // Without a new input there is nothing to copy, so wertOut is not written in this
            // case.
            if (!wertIn.NewValueAvailable)
                return SimulationStatus.Invalid;

            wertOut.NewValue = wertIn.NewValue; 


            return SimulationStatus.Valid;
        }
    }
}
