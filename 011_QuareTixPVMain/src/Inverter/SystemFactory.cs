using System.Collections.Generic;
using QuareTix.PV.Main.Inverter.Dimensioning;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Last filter of the automatic wiring: rates the variants (per wiring for one module area,
    /// per system inverter otherwise), keeps the best of each kind and sorts them by points.
    /// </summary>
    class SystemFactory : AutomaticDimensioning
    {
        public SystemFactory(List<AutomaticPvSystem> liste)
            : base(liste)
        {
        }

        public List<AutomaticPvSystem> FilterObjects(bool oneArea, ModuleAreaList areas)
        {
            return Calculate(oneArea, areas);
        }
    }
}
