/*
 * Builds the off-grid plant from a ModelClass. Horizontal meteo components and the PV system feed
 * a Gesamtverteiler, and an Inselnetz is attached to it. The Inselnetz then gets a backup
 * generator plus its Zusatzgenerator, or the no-backup hookup when SystemData.HasBackUpGenerator
 * is false. Next come three Verbraucher, and finally the Clusterkonfiguration. Plant is reset
 * first, so each call starts from an empty plant.
 */
using System.Runtime.CompilerServices;
using QuareTix.Common;
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Main.Simulation
{
    public class PVOffGridPlantBuilder : SimulationFrameworkPlantBuilder
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public override Plant BuildPlant(ModelClass model)
        {
            plant = new Plant();
            Component gesamtverteilerFromSC = AddGesamtverteiler();
            // The offset returned after adding the meteo components is passed on to BuildPVSytem.
            double lastMeteoOffset =AddMeteoComponentsHorizontal(model.Meteo.GetMeteoFile, model.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToInvString());

            BuildPVSytem(model, gesamtverteilerFromSC, lastMeteoOffset);

            double diesel = model.ACNetz.NetzSpannung.Value;
            double maximumCurrent = model.Clusterkonfiguration.MaxCurrent;                         //[A]
            double dcGesamtverlust = model.ACNetz.Gesamtverlust.Value;

            // The Inselnetz receives the load data, the cluster's maximum current, the AC net's
            // NetzSpannung and its Gesamtverlust.
            Component inselnetzFromSC = AddInselnetz(gesamtverteilerFromSC, model.VerbrauchData, maximumCurrent, diesel, dcGesamtverlust);

            if (model.SystemData.HasBackUpGenerator)
            {
                AddBackUpGeneratorToInselnetz(model.ZusatzgeneratorData, inselnetzFromSC);
                BuildZusatzgenerator(inselnetzFromSC, model.ZusatzgeneratorData);
            }
            else
            {
                AddNoBackUpGeneratorToInselnetz(inselnetzFromSC);
            }

            Component VKontinuier = AddVerbraucher("kontinuier", model.VerbrauchData.KeinPrio);
            // The loads use indices 0, 1 and 2 in order: KeinPrio as kontinuier, then Prio1 and
            // Prio2.
            ConnectVerbraucherInselnetz(0, VKontinuier, inselnetzFromSC);

            Component VPrio1 = AddVerbraucher("prio1", model.VerbrauchData.Prio1);
            ConnectVerbraucherInselnetz(1, VPrio1, inselnetzFromSC);

            Component VPrio2 = AddVerbraucher("prio2", model.VerbrauchData.Prio2);
            ConnectVerbraucherInselnetz(2, VPrio2, inselnetzFromSC);

            // The cluster is built last and gets an average SOC value computed from
            // ZusatzgeneratorData. This happens whether or not a backup generator was added.
            BuildClusterkonfiguration(inselnetzFromSC, model.Clusterkonfiguration, GetAverageSocValue(model.ZusatzgeneratorData));

            return plant;
        }
    }
}
