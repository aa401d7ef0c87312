/*
 * Registers itself for use with Hochsetzsteller and gives the owning component four input ports
 * (tracker voltage, tracker current, test power, STC power) and one power output port. It holds no
 * logic, so values only pass through ports that other code reads and writes.
 */
using QuareTix.Simulation;
using QuareTix.Simulation.MathHelpers;

namespace QuareTix.SimulationElectricalSystems
{
    public class AnschlussHochsetzsteller : SubComponent
    {
        public Port<double> InTrackerUDC, InTrackerIDC, InTrackerPDCTest, InSTCPower;
        public Port<double> OutPDCmaxACAbregelung;
        public AnschlussHochsetzsteller(Component parent, string name)
            : base(parent, name)
        {
            // Puts Hochsetzsteller on the list of component types this sub-component serves.
            this.TypesOfComponentThatUseThisClass.Add(typeof(Hochsetzsteller));

            // Each port name starts with the sub-component name, so two instances under one parent
            // get distinct port names.
            this.InTrackerUDC = new Port<double>(this, name + ".In.TrackerUDC", parent.Info, VoltageContext.Instance, PortClassification.Input);
            this.InTrackerIDC = new Port<double>(this, name + ".In.TrackerIDC", parent.Info, CurrentContext.Instance, PortClassification.Input);
            this.InTrackerPDCTest = new Port<double>(this, name + ".In.TrackerPDCTest", parent.Info, PowerContext.Instance, PortClassification.Input);
            this.InSTCPower = new Port<double>(this, name + ".In.STCPower", parent.Info, PowerContext.Instance, PortClassification.Input);
            this.OutPDCmaxACAbregelung = new Port<double>(this, name + ".Out.PDCmaxACAbregelung", parent.Info, PowerContext.Instance, PortClassification.Output);
        }
    }
}
