/*
 * Drives the simulation framework for each kind of run. It gets a plant builder, a sim-info
 * builder and a results manager from a factory, builds the plant from the shared ModelClass
 * instance, and loads it into the single SimulationManager. It then registers every logging
 * variable, starts the run and copies the logged series back into the result groups for the
 * results manager to evaluate. The order matters: LoadSystem, then SetLogging for each variable,
 * then StartSimulation, then InitResultGroupsWithValues, which ends by resetting the results file.
 * SimulatePlant also skips reruns when the model string from LoadSystem matches the stored one,
 * and keeps a shade-free reference energy for shading-loss runs.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading.Tasks;

using System.Linq;


using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.PvField;

using QuareTix.PV.Contracts;

using QuareTix.Common;

namespace QuareTix.PV.Main.Simulation
{
    public class SimulationFrameworkController
    {
        /// <summary>
        /// One manager shared by every entry point of this controller, created with the hourly
        /// results path.
        /// </summary>
        private readonly SimulationManager m_SimulationManager;
        private SimulationFrameworkResultsManager m_ResultManager;
        /// <summary>
        /// Overwritten by GetTimeResult through an out parameter. Its length against
        /// m_AnzahlZeitschritte decides SimulationAborted.
        /// </summary>
        private double[] m_Results;
        /// <summary>
        /// Expected number of time steps. Both constructors set it to 8760, which is 365 × 24
        /// hourly steps.
        /// </summary>
        private int m_AnzahlZeitschritte;
     
        /// <summary>
        /// Shade-free available energy. It is kept between calls so that a later shaded run can
        /// store it in its results.
        /// </summary>
        private double m_MaximaleLeistungW;
       
        /// <summary>
        /// Model string of the last shade-free reference run. It is copied into the results after a
        /// shaded run.
        /// </summary>
        private string m_OldAbschModellString = string.Empty;
        private SimulationInfos m_SimInfos;
        private PVModuleKennliniePlantBuilder m_PlantFactory;
        private PVModuleKennlinieResultsManager m_PVModuleKennliniePlantResults;

        private IMainPresenter m_mainPresenter;

        /// <summary>
        /// Set by every entry point. InitResultGroupsWithValues reads it to decide whether off-grid
        /// messages are collected.
        /// </summary>
        private SimulationType m_typeOfSimulation;

        public bool SimulationAborted
        {
            // A run counts as complete only when the time array has exactly 8760 entries. The
            // one-element placeholders stay aborted unless a finished run replaces them. The
            // full-length arrays set on the skip paths count as not aborted.
            get { return m_Results.Length != m_AnzahlZeitschritte; }
        }

        public static string PlantNode
        {
            get { return "PlantNode"; }
        }

        /// <summary>
        /// No presenter is set here, so SimulatePlant skips the waiting-cursor call.
        /// GetResultGroups uses this constructor.
        /// </summary>
        public SimulationFrameworkController()
        {
            m_AnzahlZeitschritte = 8760;
            m_OldAbschModellString = string.Empty;
            m_SimulationManager = new SimulationManager (ProgramConfiguration.ConfigInfo.SimResultsHourlyPath);
        }

        public SimulationFrameworkController(IMainPresenter mainPresenter)
        {
            m_AnzahlZeitschritte = 8760;
            m_OldAbschModellString = string.Empty;
            m_SimulationManager = new SimulationManager(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath);
            m_mainPresenter = mainPresenter;
        }

        /// <summary>
        /// Runs three one-second simulations of the module characteristic, at the empty, maximum
        /// and minimum test conditions. The first gives the open-circuit voltage, the other two
        /// give MPP voltages.
        /// </summary>
        public PruefstellenResultsDTO CalculatePruefstellen(PruefstellenDTO data)
        {
            m_PlantFactory = new PVModuleKennliniePlantBuilder(data.Modulflaeche);
            var simInfosBuilder = new SimulationFrameworkSimInfoBuilder
                                      {
                                          LogInterval = SimTimes.EineSekunde,
                                          MinimalTimeStep = SimTimes.EineSekunde,
                                          StartTime = SimTimes.Beginn0,
                                          StopTime = SimTimes.EineSekunde
                                      };
            m_SimInfos = simInfosBuilder.BuildSimulationInfos();

            var data1 = new PruefstellenResultsDTO();
            m_PVModuleKennliniePlantResults = new PVModuleKennlinieResultsManager();
            // Each call returns the same shared results manager, so its value must be read before
            // the next call overwrites it.
            data1.U0 = CalcDaWiZeugs(data.TLeer, data.GLeer).Uo;
            data1.UMax = CalcDaWiZeugs(data.TMax, data.GMax).UMpp;
            data1.UMin = CalcDaWiZeugs(data.TMin, data.GMin).UMpp;
            return data1;
        }

        /// <summary>
        /// The first argument becomes the builder's temperature and the second its irradiance. The
        /// method then builds, loads, registers logging, runs and reads the results, and calculates
        /// into m_PVModuleKennliniePlantResults.
        /// </summary>
        private PVModuleKennlinieResultsManager CalcDaWiZeugs(double a, double b)
        {
            m_PlantFactory.Temperatur = a;
            m_PlantFactory.Einstrahlung = b;

            var plant = m_PlantFactory.BuildPlant(ModelClass.Instance);
            m_SimulationManager.LoadSystem(plant, m_SimInfos);
            InitResultGroupsWithPossilbeValues(m_PVModuleKennliniePlantResults);
            m_SimulationManager.SetResultsPath(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath + @"\TestWerte.mdf");
            m_SimulationManager.StartSimulation();
            InitResultGroupsWithValues(m_PVModuleKennliniePlantResults);
            m_PVModuleKennliniePlantResults.CalculateResults(m_Results);
            return m_PVModuleKennliniePlantResults;
        }

        /// <summary>
        /// Returns, if results for time is avalable
        /// </summary>
        /// <returns></returns>
        public bool GetTimeResult()
        {
            // Replaces m_Results with the time series. The returned flag picks parallel or
            // sequential reading in InitResultGroupsWithValues.
            return m_SimulationManager.ReturnResultTime(out m_Results);
        }

        public double[] SimulatePVOnGrid1Modul()
        {
            m_typeOfSimulation = SimulationType.OnGrid1Modul;

            SimulationFrameworkPlantBuilder builder;
            SimulationFrameworkSimInfoBuilder simInfoBuilder;
            var factory = new SimulationFactory();
            // The factory supplies all three collaborators at once. The final cast requires it to
            // return a OnePVModuleResultsManager for this type.
            factory.MakeSimulationClasses(m_typeOfSimulation, out builder, out simInfoBuilder, out m_ResultManager);
            var plant = builder.BuildPlant(ModelClass.Instance);
            var simInfos = simInfoBuilder.BuildSimulationInfos();

            m_SimulationManager.LoadSystem(plant, simInfos);

            InitResultGroupsWithPossilbeValues(m_ResultManager);
            // Here the results path is set after logging is registered, unlike in SimulatePlant.
            m_SimulationManager.SetResultsPath(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath + @"\TestWerte.mdf");

            m_SimulationManager.StartSimulation();
            InitResultGroupsWithValues(m_ResultManager);
            
            return ((OnePVModuleResultsManager) m_ResultManager).SolarErtragWatt;
        }

        /// <summary>
        /// Runs with the progress window (SimulationController.SimulateOffGridPlantWithWindow).
        /// </summary>
        public void SimulatePlant(SimulationType typeOfSimulation)
        {
            // Defaults to showing the progress window and simulating with shading.
            SimulatePlant(typeOfSimulation, true, false);
        }

        public void SimulatePlant(SimulationType typeOfSimulation, bool withWindow)
        {
            SimulatePlant(typeOfSimulation, withWindow, false);
        }

        public void SimulatePlant(SimulationType typeOfSimulation, bool withWindow, bool withoutShadow)
        {
            m_typeOfSimulation = typeOfSimulation;
            var factory = new SimulationFactory();
            var simInfoBuilder = factory.MakeSimulationFrameworkSimInfoBuilder(typeOfSimulation);
            // Whether the meteo file exists decides the whole flow: no build, no run and a
            // missing-data message when it is absent.
            var meteoFileExists = File.Exists(ModelClass.Instance.Meteo.GetMeteoFile);
            // Receives the string returned by LoadSystem. It is compared with the stored model
            // strings to detect an unchanged model and is saved as ModelString after a run.
            string well_wieder_maNneu = "";

            if (meteoFileExists)
            {
                var simInfos = simInfoBuilder.BuildSimulationInfos();

                var plantBuilder = factory.MakeSimulationFrameworkPlantBuilder(typeOfSimulation);
                plantBuilder.SimulateWithoutShadow = withoutShadow;
                var plant = plantBuilder.BuildPlant(ModelClass.Instance);
                m_SimulationManager.SetResultsPath(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath);
                
                well_wieder_maNneu = m_SimulationManager.LoadSystem(plant, simInfos);

                // Logging must be registered before the plant object is disposed. Later steps only
                // use m_SimulationManager.
                m_ResultManager = factory.MakeSimulationFrameworkResultsManager(typeOfSimulation);
                InitResultGroupsWithPossilbeValues(m_ResultManager);
                plant.Dispose();
                GC.Collect();

                if (typeOfSimulation == SimulationType.OffGrid)
                {
                    // Off-grid runs also log messages for the island grid and for each cluster.
                    // Cluster names are the first entry with the cluster index appended.
                    SetLogging(SimDict.Inselnetz[0], SimDict.var_Meldungen);
                    for (var i = 0; i < ModelClass.Instance.Clusterkonfiguration.Clusters.Count(); i++)
                    {
                       SetLogging(SimDict.Cluster[0] + i, SimDict.var_Meldungen);
                    }
                }

                // No 3D shading data is available for a shade-free run, so its model string is
                // cleared and the method returns without running. A full-length m_Results makes
                // SimulationAborted false. The early return also skips the result, cursor and
                // message steps below.
                if (withoutShadow && !plantBuilder.ShadingAvailableIn3D)
                {//no Shading
                    ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow = string.Empty;
                    m_Results = new double[m_AnzahlZeitschritte];
                    return;
                }

                // The model is unchanged since the last shade-free run. A stored available energy
                // above zero is reused without running. Otherwise execution falls through and the
                // shade-free run is repeated.
                if (withoutShadow && well_wieder_maNneu == ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow)
                {
                    m_Results = new double[m_AnzahlZeitschritte];
                    if (ModelClass.Instance.Result.SimulationResults.AvailablePVEnergyWithoutShadow > 0)
                    {
                        m_MaximaleLeistungW = ModelClass.Instance.Result.SimulationResults.AvailablePVEnergyWithoutShadow;
                        return;
                    }
                }

                // A shaded run whose model string matches the stored one returns at once and keeps
                // the existing results.
                if (!withoutShadow && well_wieder_maNneu == ModelClass.Instance.Result.SimulationResults.ModelString)
                {
                    m_Results = new double[m_AnzahlZeitschritte];
                    return;
                }

                if (withWindow)
                {
                    var progessWindow = new ProgressWindow();

                    if (withoutShadow)
                    {
                        progessWindow.SetTitle(Resources.RS_BerechnungAbschattungsverluste);
                    }

                    var pvatP = new PVatPWindow(progessWindow);
                    // One-element placeholder that reads as aborted unless StartSimulation,
                    // started by the window through SimulationStartMethod, replaces it with the
                    // time array. The window also gets the step callback and the stop handler.
                    m_Results = new double[1];
                    m_SimulationManager.OnSimStep = pvatP.SimulationManager_SimStep;
                    pvatP.SimulationStartMethod = StartSimulation;
                    pvatP.InitSimulationStop(m_SimulationManager.StopSimulation);
                    pvatP.Start();
                }
                else
                {
                    StartSimulation();
                }

            }
            else
            {
                m_Results = new double[1];
            }

            

            if (m_mainPresenter != null)
            {
                m_mainPresenter.SetCursorWaiting();
            }
            
            // Results are written only when the meteo file exists and the run produced a
            // full-length time array.
            if (meteoFileExists && !SimulationAborted)
            {
                if (!withoutShadow)
                {
                    m_OldAbschModellString = ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow;
                }

                ModelClass.Instance.Result.SimulationResults = m_ResultManager.CalculateResults(m_Results);
                ModelClass.Instance.Result.SimulationResults.ModelString = well_wieder_maNneu;

                // Every shade-free run that reaches this point becomes the new reference.
                // Its available energy is AC generator energy minus feed-in curtailment; for
                // example 10000 − 500 = 9500.
                if (withoutShadow)
                {
                    m_OldAbschModellString = well_wieder_maNneu;
                    ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow = m_OldAbschModellString;

                    m_MaximaleLeistungW = ModelClass.Instance.Result.SimulationResults.PVGeneratorenergieAC.YearlyValueSI - ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.EinspeiseAbregelung.YearlyValueSI;

                }
                else
                {
                    // A shaded run carries over the shade-free reference string and energy, so the
                    // shading loss can be compared against it.
                    ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow = m_OldAbschModellString;
                    ModelClass.Instance.Result.SimulationResults.AvailablePVEnergyWithoutShadow = m_MaximaleLeistungW;
                }
            }
            else
            {
                // After an aborted run or a missing meteo file, the model strings are cleared and
                // the results replaced by a fresh SimulationResults.
                ModelClass.Instance.Result.SimulationResults.ModelString = string.Empty;
                ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow = string.Empty;
                ModelClass.Instance.Result.SimulationResults = new SimulationResults();
            }

            if (m_ResultManager != null)
            {
                // The group list is remembered for file writing before the manager is disposed
                // below.
                ResultsToFileWriteController.RememberResultGroups(m_ResultManager.ResultGroups);
            }

            if (!meteoFileExists)
            {
                var meldung = new SimulationsMeldung(Guid.NewGuid().ToString(), string.Format(Resources.RS_KeineKlimadatenGefunden, ModelClass.Instance.Meteo.GetMeteoFile), ErrorType.Requirements);
                ModelClass.Instance.Result.SimulationResults.Meldungen.Add(meldung);
            }

            if (m_ResultManager != null)
            {
                m_ResultManager.Dispose();
                GC.Collect();
            }


            if (ModelClass.Instance.Result.SimulationResults.Meldungen.Count > 0)
            {
                // The second argument is SimulationAborted when the meteo file exists, and true
                // when it is missing.
                ErrorController.Instance.ShowErrors(ModelClass.Instance.Result.SimulationResults.Meldungen, (meteoFileExists ? SimulationAborted : true));
            }
        }

        /// <summary>
        /// Shared by the window delegate and the direct path. It runs the simulation, then reads
        /// every logged series into the current results manager.
        /// </summary>
        private void StartSimulation()
        {
            m_SimulationManager.StartSimulation();
            InitResultGroupsWithValues(m_ResultManager);
        }

        /// <summary>
        /// Simulate Radiation per m²
        /// </summary>
        /// <param name="area"></param>
        /// <returns></returns>
        public double SimulateRadiation(ModuleArea area)
        {
            // The area must be set on the builder before BuildPlant. The result is the radiation
            // converted into the current unit system.
            m_typeOfSimulation = SimulationType.RadiationPerSquareMeter;
            SimulationFrameworkPlantBuilder builder;
            SimulationFrameworkSimInfoBuilder simInfoBuilder;
            var factory = new SimulationFactory();
            factory.MakeSimulationClasses(m_typeOfSimulation, out builder, out simInfoBuilder, out m_ResultManager);
            
            ((RadiationPerSMPlantBuilder) builder).ModulArea = area;
            var plant = builder.BuildPlant(ModelClass.Instance);
            var simInfos = simInfoBuilder.BuildSimulationInfos();

            m_SimulationManager.LoadSystem(plant, simInfos);
           
            InitResultGroupsWithPossilbeValues(m_ResultManager);
            m_SimulationManager.SetResultsPath(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath + @"\TestWerte.mdf");

            m_SimulationManager.StartSimulation();

            InitResultGroupsWithValues(m_ResultManager);
            m_ResultManager.CalculateResults(m_Results);
            return ((RadiationPerSquareMeterResultsManager) m_ResultManager).Radiation.ValueInCurrentUnitSystemAsDouble(
                UnitTypes.Radiation);
        }


        public List<double> SimulateBestOrientation(Guid modulFeldId, List<double> gamma, List<double> alpha)
        {
            // gamma and alpha need at least three entries each. The same probe angles go to both
            // the builder and the results manager, and the manager's internal arrays are reset
            // before the run.
            m_typeOfSimulation = SimulationType.BestOrientation;
            SimulationFrameworkPlantBuilder builder;
            SimulationFrameworkSimInfoBuilder simInfoBuilder;
            var factory = new SimulationFactory();

            factory.MakeSimulationClasses(m_typeOfSimulation, out builder, out simInfoBuilder, out m_ResultManager);

            (builder as BestOrientationPlantBuilder).BestOrientationInit(modulFeldId);

            (builder as BestOrientationPlantBuilder).baseGammaSondierungX = gamma[0];
            (builder as BestOrientationPlantBuilder).baseGammaSondierungY = gamma[1];
            (builder as BestOrientationPlantBuilder).baseGammaSondierungZ = gamma[2];
            (builder as BestOrientationPlantBuilder).baseAlphaSondierungX = alpha[0];
            (builder as BestOrientationPlantBuilder).baseAlphaSondierungY = alpha[1];
            (builder as BestOrientationPlantBuilder).baseAlphaSondierungZ = alpha[2];

            (m_ResultManager as BestOrientationResultsManager).baseGammaSondierungX = gamma[0];
            (m_ResultManager as BestOrientationResultsManager).baseGammaSondierungY = gamma[1];
            (m_ResultManager as BestOrientationResultsManager).baseGammaSondierungZ = gamma[2];
            (m_ResultManager as BestOrientationResultsManager).baseAlphaSondierungX = alpha[0];
            (m_ResultManager as BestOrientationResultsManager).baseAlphaSondierungY = alpha[1];
            (m_ResultManager as BestOrientationResultsManager).baseAlphaSondierungZ = alpha[2];
            (m_ResultManager as BestOrientationResultsManager).DefaultValuesForInternalArrays();

            var plant = builder.BuildPlant(ModelClass.Instance);
            var simInfos = simInfoBuilder.BuildSimulationInfos();
            m_SimulationManager.LoadSystem(plant, simInfos);

            InitResultGroupsWithPossilbeValues(m_ResultManager);
            m_SimulationManager.SetResultsPath(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath + @"\TestWerte.mdf");

            m_SimulationManager.StartSimulation();

            InitResultGroupsWithValues(m_ResultManager);
            m_ResultManager.CalculateResults(m_Results);

            var orientationResults = (m_ResultManager as BestOrientationResultsManager).get_RadiationAndOrientation();
            var resultGroups = (m_ResultManager as BestOrientationResultsManager).ResultGroups;
            // Keeps the largest yearly value. Only a strictly greater value replaces it, so the
            // first of equal maxima wins. At least one value must exceed zero for a signal name to
            // be taken.
            double maxOrientation = 0;
            string textToSplit = "";
            foreach (var orientationResult in orientationResults)
            {
                // Result groups are matched to orientation results by position. The first
                // logging's signal name carries the orientation.
                var logging = resultGroups[orientationResults.IndexOf(orientationResult)].Loggings.First();
                if (maxOrientation < orientationResult.YearlyValueSI)
                {
                    maxOrientation = orientationResult.YearlyValueSI;
                    textToSplit = logging.SignalName;
                }

            }

            // Takes the text before the first space and splits it at '-'. For a name such as
            // "X-30-180 a", fields 1 and 2 give 30 and 180. The list returned is those two numbers
            // followed by the maximum yearly value.
            var splittedText = textToSplit.Split(' ')[0].Split('-');
            return new List<double>() { Double.Parse(splittedText[1]), Double.Parse(splittedText[2]), maxOrientation };
        }

        public void WriteXMLPlant(string fileName)
        {
            // Saves the XML of the system currently loaded in the manager.
            var doc = m_SimulationManager.GetXml();
            doc.Save(fileName);
        }

        private void InitResultGroupsWithValues(SimulationFrameworkResultsManager resManager)
        {
            // The time series is read first. Its success decides whether the groups are filled in
            // parallel, one group per task, or in the sequential loop below, which does the same
            // work.
            var useDataReader = GetTimeResult();

            if (useDataReader)
            {
                Parallel.ForEach(resManager.ResultGroups, group => InitialiseDataToLoggingVariables(group));
            }
            else
            {
                foreach (var group in resManager.ResultGroups)
                {
                    double[] returnArr = new double[] { };
                    string name = "";

                    foreach (var myLogging in group.Loggings)
                    {
                        m_SimulationManager.ReturnResult(myLogging.ComponentName, myLogging.LoggingName, out returnArr, out name);
                        myLogging.Values = returnArr;
                        myLogging.UnitName = name;
                    }

                    string[] returnString = new string[] { };
                    foreach (var myInfoLogging in group.InfoLoggings)
                    {
                        m_SimulationManager.ReturnResult(myInfoLogging.ComponentName, myInfoLogging.LoggingName, out returnString, out name);
                        myInfoLogging.Values = returnString;
                        myInfoLogging.UnitName = name;
                    }
                }
            }

            // Off-grid messages are appended to m_ResultManager, not to the manager passed in.
            // They are read for the island grid and then for each cluster, under the names
            // registered in SimulatePlant.
            if (m_typeOfSimulation == SimulationType.OffGrid)
            {
                string[] meldTemporary = null;
                string unit = null;
                m_SimulationManager.ReturnResult(SimDict.Inselnetz[0], SimDict.var_Meldungen, out meldTemporary, out unit);
                foreach (var meldung in meldTemporary)
                {
                    m_ResultManager.Meldungen.Add(meldung);
                }
                for (var i = 0; i < ModelClass.Instance.Clusterkonfiguration.Clusters.Count(); i++)
                {
                    m_SimulationManager.ReturnResult(SimDict.Cluster[0] + i, SimDict.var_Meldungen, out meldTemporary, out unit);
                    foreach (var meldung in meldTemporary)
                    {
                        m_ResultManager.Meldungen.Add(meldung);
                    }
                }

            }

            // Must stay last, after every series has been read.
            m_SimulationManager.ResetResultsFile();
        }

        private void SetLogging(string name, string loggingname)
        {
            m_SimulationManager.SetLogging(name, loggingname);
        }

        /// <summary>
        /// Registers every numeric and info logging of each group. It must run after LoadSystem and
        /// before StartSimulation, or the values cannot be read afterwards.
        /// </summary>
        private void InitResultGroupsWithPossilbeValues(SimulationFrameworkResultsManager resManager)
        {
            foreach (var group in resManager.ResultGroups)
            {
                foreach (var myLogging in group.Loggings)
                {
                    SetLogging(myLogging.ComponentName, myLogging.LoggingName);
                }

                foreach (var myInfoLogging in group.InfoLoggings)
                {
                    SetLogging(myInfoLogging.ComponentName, myInfoLogging.LoggingName);
                }
            }
        }

        /// <summary>
        /// Returns a List of SimulationManagerResult groups from the old results file. The SimulationManagerResults contain the LoggingVariables associated with the results. ATTENTION!
        /// This method only returns results, if the SimulationManager still initialized, as the whole simulation is not loaded outside of the SimulationManager
        /// </summary>
        /// <returns></returns>
        public static List<SimulationManagerResult> GetResultGroups()
        {
            // Returns null when the results file is missing. Otherwise it reads that file through
            // a temporary controller that never calls LoadSystem.
            if (!File.Exists(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath))
            {
                return null;
            }
            else
            {
                var factory = new SimulationFactory();
                // Off-grid takes priority. Otherwise consumption chooses between
                // OnGridEigenverbrauch and OnGrid.
                SimulationType type = ModelClass.Instance.SystemData.OffGrid ? SimulationType.OffGrid : ModelClass.Instance.SystemData.HasConsumption ? SimulationType.OnGridEigenverbrauch : SimulationType.OnGrid;
                var resMan = factory.MakeSimulationFrameworkResultsManager(type);

                var tempSimCtrl = new SimulationFrameworkController();
                
                tempSimCtrl.m_SimulationManager.SetResultsPath(ProgramConfiguration.ConfigInfo.SimResultsHourlyPath);
                tempSimCtrl.InitResultGroupsWithValues(resMan);
                resMan.CalculateResults(tempSimCtrl.m_Results);

                return resMan.ResultGroups;
            }
            
        }


        /// <summary>
        /// Fills one group: numeric loggings get double arrays and info loggings get string arrays,
        /// each together with its unit name.
        /// </summary>
        private void InitialiseDataToLoggingVariables(SimulationManagerResult group)
        {
            double[] returnArr = new double[] { };
            string name = "";

            foreach (var myLogging in group.Loggings)
            {
                m_SimulationManager.ReturnResult(myLogging.ComponentName, myLogging.LoggingName, out returnArr, out name);
                myLogging.Values = returnArr;
                myLogging.UnitName = name;
            }

            string[] returnString = new string[] { };
            foreach (var myInfoLogging in group.InfoLoggings)
            {
                m_SimulationManager.ReturnResult(myInfoLogging.ComponentName, myInfoLogging.LoggingName, out returnString, out name);
                myInfoLogging.Values = returnString;
                myInfoLogging.UnitName = name;
            }
        }
    }
}
