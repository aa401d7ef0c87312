/*
 * Builds a simulation plant with horizontal meteo components plus one inclined meteo component for
 * each tilt and azimuth pair on a grid, all using one module field. The constructor sets default
 * ranges, and BuildPlant reads the public range fields, so any changes must be made before it is
 * called.
 */
using System;
using QuareTix.Common;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.Simulation;

namespace PVSOLpremium.Projects
{
    class InclinationGridPlantBuilder : SimulationFrameworkPlantBuilder
    {
        public double TiltStart;
        public double TiltEnd;
        public double TiltStep;
        public double AzimuthStart;
        public double AzimuthEnd;
        public double AzimuthStep;

        public Guid ModuleFieldId { get; set; }

        public override Plant BuildPlant(QuareTix.PV.Main.ModelClass model)
        {
            plant = new Plant();
            AddMeteoComponentsHorizontal(model.Meteo.GetMeteoFile, model.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToInvString());

            // End bounds are exclusive, so the defaults give tilts 0 to 75 (6 values) and azimuths
            // 0 to 330 (12 values), which makes 72 inclined components.
            for (var tilt = TiltStart; tilt < TiltEnd; tilt += TiltStep)
            {
                for (var azimuth = AzimuthStart; azimuth < AzimuthEnd; azimuth += AzimuthStep)
                {
                    // Each component name joins two table strings with the current tilt and
                    // azimuth values.
                    AddMeteoComponentsInclined(HiddenStrings.HiddenStringTable.Get(59518) + tilt
                        + HiddenStrings.HiddenStringTable.Get(59524) + azimuth,
                        model.PVModule.GetModulfeld(ModuleFieldId), tilt, azimuth);
                }
            }

            return plant;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public InclinationGridPlantBuilder()
        {
            ObfuscatorRuntime.StartupHook.Initialize();
            TiltStart = 0;
            TiltEnd = 90;
            TiltStep = 15;
            AzimuthStart = 0;
            AzimuthEnd = 360;
            AzimuthStep = 30;
        }
    }
}
