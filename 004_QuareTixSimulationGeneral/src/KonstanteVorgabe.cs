/*
 * Outputs the fixed parameter wert on its single output port every time step. It has no inputs to
 * wait for, so it never reports incomplete input and always returns OK.
 */
using System.Text;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Konstante Vorgabe
    /// </summary>
    public class KonstanteVorgabe : Component
    {
        public Parameter<double> wert;

        public Port<double> wertOut;

        public KonstanteVorgabe(string name, SimulationInfo info)
            : base(name, info)
        {
            wert = new Parameter<double>(this, Resource.GetString("KonstanteVorgabe_wert"), UnspecificContext.Instance);
            wertOut = new Port<double>(this, Resource.GetString("KonstanteVorgabe_wertOut"), info, UnspecificContext.Instance, PortClassification.Output);
        }
        
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize,ref double? requestedNextStepSize)
        {
            wertOut.NewValue = wert.Value;

            return SimulationStatus.OK;
        }
    }

}
