using System.Collections.Generic;

namespace Bj2NFMfKQDdgRaiS8bi
{
    /// <summary>
    /// Parallel entries of an inverter for the variant generator (<see cref="QuareTix.PV.Main.Inverter.TupelCalc"/>
    /// under the names the generator calls).
    /// </summary>
    class Ar9CZMfBkL9CKQBN8CK : QuareTix.PV.Main.Inverter.TupelCalc
    {
        public Ar9CZMfBkL9CKQBN8CK(int mppCount, int areaCount, QuareTix.PV.Main.Inverter.InverterWrapper.Parallelbetrieb parallelMode)
            : base(mppCount, areaCount, parallelMode)
        {
        }

        public List<QuareTix.PV.Main.Inverter.ParallelEintrag> tuSQPgga1js()
        {
            return GetParallelMppListe();
        }
    }
}
