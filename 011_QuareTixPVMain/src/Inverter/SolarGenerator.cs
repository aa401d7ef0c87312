using System.Linq;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// The strings of one automatic wiring variant on its module areas.
    /// </summary>
    class SolarGenerator
    {
        private readonly AutomaticPvSystem system;
        private readonly ModuleAreaList areas;

        public SolarGenerator(AutomaticPvSystem aSystem, ModuleAreaList aAreas)
        {
            system = aSystem;
            areas = aAreas;
        }

        /// <summary>
        /// Number of different string kinds (module area and modules in series) over all used
        /// MPP trackers of all inverters.
        /// </summary>
        public int GetDifferentStrings()
        {
            return system.SelectMany(wr => wr.MppListe)
                .Where(mpp => mpp.Strings > 0 && mpp.NumberInSeries > 0)
                .Select(mpp => new { mpp.ModuleAreaID, mpp.NumberInSeries })
                .Distinct()
                .Count();
        }
    }
}
