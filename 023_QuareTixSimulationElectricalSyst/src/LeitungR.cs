/*
 * Describes a wire segment as a subcomponent. It has series and parallel resistance parameters, a
 * current input, and a voltage output port of iteration type. Both ports are named with the
 * subcomponent name as prefix and take the parent's simulation info.
 */
using QuareTix.Simulation;
using XPort = QuareTix.Simulation.Port<double>;

namespace QuareTix.SimulationElectricalSystems
{
    public class LeitungR : SubComponent
    {
        #region ChangeableProperties 
        public Parameter<double> Rs;

        public Parameter<double> Rp;
        /// <summary>
        /// Inlet
        /// </summary>

        public XPort InI;

        /// <summary>
        /// Outlet
        /// </summary>

        public IterationPort OutU;
        #endregion

        #region Constructor
        public LeitungR(Component parent, string name)
      : base(parent, name)
        {
            // Registers KabelbaumR as a component type that uses this subcomponent.
            this.TypesOfComponentThatUseThisClass.Add(typeof(KabelbaumR));

            this.Rs = new Parameter<double>(this, "Rs");
            this.Rp = new Parameter<double>(this, "Rp");

            this.InI = new XPort(this, this.Name + " I in", parent.Info, CurrentContext.Instance, PortClassification.ClassifiedConstrainedConstArgs);
            this.OutU = new IterationPort(this, this.Name + " U out", parent.Info, VoltageContext.Instance, PortClassification.ClassifiedCurrentSynchronized);
        }
        #endregion
    }
}
