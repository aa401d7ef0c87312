/*
 * Holds one state variable as data: a name, its initial value kept as text, a logging flag and a
 * context.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    using QuareTix.Simulation;
    using QuareTix.Simulation.ObjectInterface;

    public class StateVariable : IStateVariable
    {
        public StateVariable(string Name, string InitialValue)
        {
            this.Name = Name;
            this.InitialValueString = InitialValue;
        }

        public string Name { get; set; }

        public string InitialValueString { get; set; }

        public bool Logging { get; set; }

        public ContextType Context { get; set; }
    }
}
