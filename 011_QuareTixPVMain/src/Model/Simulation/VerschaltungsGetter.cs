/*
 * Chooses which inverter layout the results use. The stored layout from ModelClass is used when
 * the model lacks 3D data or direct shading; otherwise the shading-grouped layout comes from
 * ShadingEntity. MoreThanMaxWR checks the chosen layout against a configured limit.
 */
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Model.Simulation
{
    public class VerschaltungsGetter
    {
        public static int MaxNumberOfInverterForResults
        {
            [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
            get { return IniObj.Instance.Results.MaxNumberOfInvertersForResults; }
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static List<QuareTix.PV.Main.Inverter.PvSystem> GetVerschaltung()
        {
            if (IsModelClassVerschaltung())
            {
                return ModelClass.Instance.InverterData.Verschaltungen;
            }
            
            return ShadingEntity.Instance.GetPvSystems();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static List<QuareTix.PV.Main.Inverter.PvSystem> GetVerschaltung(bool withoutShadows)
        {
            // Passing true skips the shading grouping whatever the model state.
            if (!withoutShadows)
            {
                return VerschaltungsGetter.GetVerschaltung();
            }

            return ModelClass.Instance.InverterData.Verschaltungen;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static bool IsModelClassVerschaltung()
        {
            // True when either 3D data or direct shading is missing; ShadingEntity is used only
            // when both are present.
            return !ModelClass.Instance.SystemData.Has3D || !ModelClass.Instance.Visual3DModel.DirektAbschVorhanden;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static bool MoreThanMaxWR()
        {
            List<QuareTix.PV.Main.Inverter.PvSystem> result = VerschaltungsGetter.GetVerschaltung();
            int numberOfWechselrichter = 0;

            // Counts entries, not Haeufigkeit, so a grouped entry that stands for several
            // inverters counts once.
            foreach (QuareTix.PV.Main.Inverter.PvSystem verschaltung in result)
            {
                foreach (WrObj item in verschaltung)
                {
                    numberOfWechselrichter++;
                }
            }
            // The test is strictly greater, so a count equal to the limit returns false.
            return numberOfWechselrichter > MaxNumberOfInverterForResults;
        }
    }
}
