using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Sizing state of an inverter system for the result headers.
    /// </summary>
    class DeratingCalculator : ErrorChecksListEstimate
    {
        public DeratingCalculator(PvSystem system, ModuleAreaList areas)
            : base(system, areas)
        {
        }

        /// <summary>The lowest tolerance result of all inverters of the system.</summary>
        public int MinimumDeratingFactor()
        {
            return WRsImRange();
        }
    }
}
