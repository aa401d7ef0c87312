using System.Collections.Generic;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Wiring limit checks of one inverter system on its module areas.
    /// </summary>
    class VsGrenzen : ErrorChecksListEstimate
    {
        public VsGrenzen(PvSystem system, ModuleAreaList areas)
            : base(system, areas)
        {
        }

        /// <summary>Limit errors of the inverter at index (1-based), prefixed with vsError.</summary>
        public List<Error> Errors(string vsError, int index)
        {
            return AnzahlModuleIMPPRanges(vsError, index);
        }

        /// <summary>False when the areas need a transformer and an inverter has none.</summary>
        public bool TrafoAnzahlMax()
        {
            return KeinTrafoImWRNotwendig();
        }
    }
}
