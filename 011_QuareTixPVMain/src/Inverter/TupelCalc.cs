using System.Collections.Generic;
using QuareTix.PV.Main.Inverter.Parallelschaltung;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// All ways of putting the module areas of one inverter on its MPP trackers, as parallel
    /// entries (one group of area indices per used tracker).
    /// </summary>
    class TupelCalc
    {
        private readonly ParallelEintragErzeuger erzeuger;

        public TupelCalc(int mppCount, int areaCount, InverterWrapper.Parallelbetrieb parallelMode)
        {
            erzeuger = new ParallelEintragErzeuger(areaCount, mppCount, parallelMode);
        }

        /// <summary>The first entry always puts each area on its own tracker.</summary>
        public List<ParallelEintrag> GetParallelMppListe()
        {
            return erzeuger.ParallelEinträge;
        }
    }
}
