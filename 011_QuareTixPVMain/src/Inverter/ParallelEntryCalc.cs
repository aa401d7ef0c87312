using System.Collections.Generic;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Parallel entries of an inverter for the variant generator (<see cref="QuareTix.PV.Main.Inverter.TupelCalc"/>
    /// under the names the generator calls).
    /// </summary>
    class ParallelEntryCalc : QuareTix.PV.Main.Inverter.TupelCalc
    {
        public ParallelEntryCalc(int mppCount, int areaCount, QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb parallelMode)
            : base(mppCount, areaCount, parallelMode)
        {
        }

        public List<QuareTix.PV.Main.Inverter.ParallelEintrag> ParallelEntries()
        {
            return GetParallelMppListe();
        }
    }
}
