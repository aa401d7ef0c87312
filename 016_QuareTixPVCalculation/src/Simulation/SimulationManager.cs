using System.ComponentModel;
using System.Xml;
using System.Xml.Serialization;

using QuareTix.Simulation;
using QuareTix.Simulation.ObjectInterface;

namespace QuareTix.PV.Calculation.Simulation
{
    public class SimulationManager
    {

        #region Data Members

        private readonly SimulationFrameworkManager _simulationFrameworkManager;

        #endregion

        #region Constructor / Destructor

        /// <summary>
        /// The results path is set on the framework manager right away, so results can be read
        /// without a separate SetResultsPath call.
        /// </summary>
        public SimulationManager(string defaultPath)
        {
            _simulationFrameworkManager = new SimulationFrameworkManager();
            // specify our exception policy as we start up
            ExceptionHandling.CurrentPolicy = ExceptionPolicy.notify;
            SetResultsPath(defaultPath);
        }

        #endregion


        public delegate void SimStepDelegate(int percentSimTime, string dayOffYear);
        SimStepDelegate _simStepDelegate;

        /// <summary>
        /// XPath to the Parts element of the component named "Plant" inside the model XML.
        /// </summary>
        public static string PlantNode { get { return "/Model/Plant/Components/Component[@Name=\"Plant\"]/Parts"; } }

        /// <summary>
        /// Setting the delegate also registers ReportSimulationProgress with the framework manager,
        /// so progress is routed through this class.
        /// </summary>
        public SimStepDelegate OnSimStep
        {
            set
            {
                _simStepDelegate = value;
                this._simulationFrameworkManager.OnSimStep = ReportSimulationProgress;
            }
        }

        public void ResetResultsFile()
        {
            _simulationFrameworkManager.ResetResultsFile();
        }


        public void SetResultsPath( string path)
        {
            _simulationFrameworkManager.FilePath = path;
        }

        public XmlDocument GetXml()
        {
            return _simulationFrameworkManager.GetXML();
        }

        public string GetXmlPlant()
        {
            // Takes the first match only; if the model has no Plant component, indexing the empty
            // node list throws.
            return _simulationFrameworkManager.GetXML().DocumentElement.SelectNodes(PlantNode)[0].InnerXml;
        }


        public string LoadSystem(Plant plant, SimulationInfos simConfig)
        {
            return _simulationFrameworkManager.LoadSystem(plant, simConfig);
        }

        public void ReturnResult<T>(string componentName, string loggingName, out T[] values, out string unitName)
        {
            _simulationFrameworkManager.ReturnResult<T>(componentName, loggingName, out values, out unitName);
        }

        /// <summary>
        /// Progress arrives in per mille, so 500 means half of the simulated time. Throws if no
        /// step delegate has been set.
        /// </summary>
        public void ReportSimulationProgress(int promille, string currentDayOfSimulation)
        {
            _simStepDelegate(promille, currentDayOfSimulation);
        }

        public bool ReturnResultTime(out double[] time)
        {
            return _simulationFrameworkManager.ReturnResultTime(out time);
        }

        /// <summary>
        /// The OnSimStep setter already registers ReportSimulationProgress, so the second
        /// assignment sets the same handler again.
        /// </summary>
        public void SetStepDelegate(SimStepDelegate simStepDo)
        {
            OnSimStep = simStepDo;
            _simulationFrameworkManager.OnSimStep = ReportSimulationProgress;
        }

        public void StartSimulation()
        {
            _simulationFrameworkManager.StartSimulation();
        }

        /// <summary>
        /// Only sets a stop flag; the run ends when the framework next checks it.
        /// </summary>
        public void StopSimulation()
        {
            _simulationFrameworkManager.setStop(true);
        }

        public void SetLogging(string componentName, string logName)
        {
            _simulationFrameworkManager.SetLogging(componentName, logName);
        }
    }
}
