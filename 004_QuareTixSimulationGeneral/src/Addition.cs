using System.Text;
using QuareTix.Simulation;

namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Komponente die zwei Eingangssignale addiert
    /// </summary>
    public class Addition : Component
    {
        public Port<double> Summand1;
        public Port<double> Summand2;
        public Port<double> Summe;

        public Addition(string name, SimulationInfo info)
            : base(name, info)
        {
            Summand1 = new Port<double>(this, Resource.GetString("Addition_Summand1"), info, UnspecificContext.Instance, PortClassification.Input);
            Summand2 = new Port<double>(this, Resource.GetString("Addition_Summand2"), info, UnspecificContext.Instance, PortClassification.Input);
            Summe = new Port<double>(this, Resource.GetString("Addition_Summe"), info, UnspecificContext.Instance, PortClassification.Output);
        }
        
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize,ref double? requestedNextStepSize)
        {
            // Check if all mandatory input ports have up to date values. If not, signal incomplete input to the simulation environment.
            if (!Summand1.NewValueAvailable ||
                !Summand2.NewValueAvailable)
            {
                return SimulationStatus.IncompleteInput;
            }

            Summe.NewValue = Summand1.NewValue + Summand2.NewValue;

            return SimulationStatus.OK;
        }
    }
}
