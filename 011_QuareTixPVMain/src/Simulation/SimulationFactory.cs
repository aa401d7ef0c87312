/*
 * Maps a SimulationType to the three objects a simulation run needs: a plant builder, a sim info
 * builder holding the time settings, and a results manager. MakeSimulationClasses returns all
 * three at once through out parameters. The three Make* methods each return one of them from the
 * same mapping, so the switch branches in both places must be kept in step. OnGridEigenverbrauch
 * gets the same classes as OnGrid, and any value not listed falls back to the OnGrid choices
 * rather than throwing. Every sim info builder here spans SimTimes.Beginn0 to SimTimes.EinJahr
 * with SimTimes.EineMinute as minimal time step.
 */
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Main.Simulation
{
    public class SimulationFactory
    {
        /// <summary>
        /// Every branch, default included, assigns all three out parameters, as C# requires before
        /// the method can return, so any new case must do the same. All three objects are new
        /// instances on each call and are not shared between calls.
        /// </summary>
        public void MakeSimulationClasses(SimulationType type, out SimulationFrameworkPlantBuilder plantBuilder, out SimulationFrameworkSimInfoBuilder simInfoBuilder, out SimulationFrameworkResultsManager resultsManager)
        {
            switch (type)
            {
                case SimulationType.OnGrid:
                    plantBuilder = new PVOnGridPlantBuilder();
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new OnGridResultsManager();
                    break;
                // Uses the same plant builder, time settings and results manager as OnGrid, so
                // nothing in this factory tells the two types apart.
                case SimulationType.OnGridEigenverbrauch:
                    plantBuilder = new PVOnGridPlantBuilder();
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new OnGridResultsManager();
                    break;
                case SimulationType.OnGrid1Modul:
                    plantBuilder = new PVOnGridPlant1ModulBuilder();
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new OnePVModuleResultsManager();
                    break;
                case SimulationType.RadiationPerSquareMeter:
                    plantBuilder = new RadiationPerSMPlantBuilder();
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new RadiationPerSquareMeterResultsManager();
                    break;
                case SimulationType.BestOrientation:
                    plantBuilder = new BestOrientationPlantBuilder();
                    // This is the only branch whose LogInterval is the sum of two
                    // SimTimes.EineStunde values. Over the same Beginn0 to EinJahr span, it
                    // therefore logs at twice the interval of the other types and yields half as
                    // many log points.
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde + SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new BestOrientationResultsManager();
                    break;
                case SimulationType.OffGrid:
                    plantBuilder = new PVOffGridPlantBuilder();
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new OffGridResultsManager();
                    break;
                // Reached for any value without its own case, including integers cast to
                // SimulationType that match no member. It mirrors OnGrid, so callers still get
                // three usable objects instead of an exception.
                default:
                    plantBuilder = new PVOnGridPlantBuilder();
                    simInfoBuilder = new SimulationFrameworkSimInfoBuilder()
                    {
                        LogInterval = SimTimes.EineStunde,
                        MinimalTimeStep = SimTimes.EineMinute,
                        StartTime = SimTimes.Beginn0,
                        StopTime = SimTimes.EinJahr
                    };
                    resultsManager = new OnGridResultsManager();
                    break;
            }
        }

        /// <summary>
        /// Hourly logging is returned, except for BestOrientation, which logs every two hours as in
        /// MakeSimulationClasses.
        /// </summary>
        public SimulationFrameworkSimInfoBuilder MakeSimulationFrameworkSimInfoBuilder(SimulationType type)
        {
            // Gives the same time settings that MakeSimulationClasses produces for the given type,
            // so code that needs only these settings can skip building a plant builder and a
            // results manager.
            return new SimulationFrameworkSimInfoBuilder()
            {
                LogInterval = type == SimulationType.BestOrientation ? SimTimes.EineStunde + SimTimes.EineStunde : SimTimes.EineStunde,
                MinimalTimeStep = SimTimes.EineMinute,
                StartTime = SimTimes.Beginn0,
                StopTime = SimTimes.EinJahr
            };
        }

        /// <summary>
        /// Picks the same plant builder type that MakeSimulationClasses picks for each case, with
        /// PVOnGridPlantBuilder for OnGridEigenverbrauch and for any unlisted value.
        /// </summary>
        public SimulationFrameworkPlantBuilder MakeSimulationFrameworkPlantBuilder(SimulationType type)
        {
            switch (type)
            {
                case SimulationType.OnGrid:
                    return new PVOnGridPlantBuilder();
                case SimulationType.OnGridEigenverbrauch:
                    return new PVOnGridPlantBuilder();
                case SimulationType.OnGrid1Modul:
                    return new PVOnGridPlant1ModulBuilder();
                case SimulationType.RadiationPerSquareMeter:
                    return new RadiationPerSMPlantBuilder();
                case SimulationType.BestOrientation:
                    return new BestOrientationPlantBuilder();
                case SimulationType.OffGrid:
                    return new PVOffGridPlantBuilder();
                default:
                    return new PVOnGridPlantBuilder();
            }
        }

        /// <summary>
        /// Picks the same results manager type that MakeSimulationClasses picks for each case, with
        /// OnGridResultsManager for OnGridEigenverbrauch and for any unlisted value.
        /// </summary>
        public SimulationFrameworkResultsManager MakeSimulationFrameworkResultsManager(SimulationType type)
        {
            switch (type)
            {
                case SimulationType.OnGrid:
                    return new OnGridResultsManager();
                case SimulationType.OnGridEigenverbrauch:
                    return new OnGridResultsManager();
                case SimulationType.OnGrid1Modul:
                    return new OnePVModuleResultsManager();
                case SimulationType.RadiationPerSquareMeter:
                    return new RadiationPerSquareMeterResultsManager();
                case SimulationType.BestOrientation:
                    return new BestOrientationResultsManager();
                case SimulationType.OffGrid:
                    return new OffGridResultsManager();
                default:
                    return new OnGridResultsManager();
            }
        }
    }
}
