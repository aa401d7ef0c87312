/*
 * Plain data for one port: its name, whether it is logged, its context and its classification.
 */
using QuareTix.Simulation;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.PV.Calculation.Simulation
{
    public class Port : IPort
    {
        public string Name { get; set; }

        public bool Logging { get; set; }

        public ContextType Context { get; set; }

        public PortClassification Classification { get; set; }
    }
}
