/*
 * Builds an MppGrenzen limits object for one MPP tracker by packing the tracker's wrapper, the
 * module area, its module and the inverter into a MppGrenzenDTO.
 */
using System;
using System.Runtime.CompilerServices;

using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    public class GenerateGrenze
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static MppGrenzen Mpp(WrObj wr, MPPTracker anMpp, ModuleArea area)
        {
            // The wrapper is chosen by the tracker's position in wr.MppListe, so that list and
            // MppWrapperListe must share the same order.
            var tcv = new MppGrenzenDTO
            {
                MppWrapper = wr.Inverter.MppWrapperListe[wr.MppListe.IndexOf(anMpp)],
                Area = area,
                Modul = area.Modul,
                Inverter = wr.Inverter
            };

            // The MppGrenzen constructor also writes the module ID, the area and the voltage
            // limits into ModelClass.Instance.PvFieldData.
            return new MppGrenzen(tcv);
        }
    }
}
