/*
 * Declares a subcomponent with one current input port and one voltage output port, both registered
 * on the parent's simulation info, and records two component types as its users.
 */
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    public class Leitung : SubComponent
    {
        public Port<double> InI;
        public Port<double> OutU;

        public Leitung(Component parent, string name)
            : base(parent, name)
        {
            base.TypesOfComponentThatUseThisClass.Add(typeof(Laderegler));
            base.TypesOfComponentThatUseThisClass.Add(typeof(Verteiler));
            // Port names append the suffix directly to the given name, without a separator.
            InI = new Port<double>(this, name + "part_InI", parent.Info, CurrentContext.Instance, PortClassification.Input);
            OutU = new Port<double>(this, name + "part_OutU", parent.Info, VoltageContext.Instance, PortClassification.Output);
        }
    }
}
