/*
 * Wraps the simulation framework's manager for the PV calculation. Construction fixes the results
 * path and the exception policy. LoadSystem first rewrites the plant's builder labels into the
 * class names the framework's factory expects, then passes the plant on. Progress reports from the
 * framework come back through ReportSimulationProgress to a delegate the caller stores via
 * OnSimStep or SetStepDelegate. Start, stop, logging and result calls are forwarded unchanged.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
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
        /// The framework manager is created first because SetResultsPath writes its FilePath.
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
        /// XPath to the Parts element of the component named Plant in the framework's exported XML.
        /// </summary>
        public static string PlantNode { get { return "/Model/Plant/Components/Component[@Name=\"Plant\"]/Parts"; } }

        /// <summary>
        /// Stores the delegate before wiring the framework to ReportSimulationProgress, so the
        /// forwarding method finds the caller's delegate once the framework can call it.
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
            // Only the first match is used, and its inner XML is returned as a string without the
            // Parts element itself.
            return _simulationFrameworkManager.GetXML().DocumentElement.SelectNodes(PlantNode)[0].InnerXml;
        }


        /// <summary>
        /// The builders name components and parts by SimDict labels (type and library of a
        /// component, type of a part); the framework's factory wants assembly and class names, as
        /// its XML export writes them. Labels not listed here pass unchanged. The percentage
        /// shading descriptor shares its labels with the 3D one, which the builders use.
        /// </summary>
        static readonly Dictionary<string, string> ClrNames = new Dictionary<string, string>
        {
            { Key(SimDict.MeteoName), G + "MeteoData" }, { Key(SimDict.Verschattung), G + "Verschattung" },
            { Key(SimDict.VerschattungHorizont), G + "HorizontVerschattung" }, { Key(SimDict.SonnenStand), G + "SonnenStand_DIN5034" },
            { Key(SimDict.EHorizontal), G + "EinstrahlungHorizontal_ReindlReduziert" }, { Key(SimDict.Nachfuehrung), G + "Nachfuehrung" },
            { Key(SimDict.EGeneigt), G + "EinstrahlungGeneigteFlaeche_HayDavies" }, { Key(SimDict.Reflektion), G + "EinstrahlungMinusReflektion" },
            { Key(SimDict.AusgangGleichEingang), G + "AusgangGleichEingang" }, { Key(SimDict.KonstanteT), G + "KonstanteVorgabe" },
            { Key(SimDict.KonstanteG), G + "KonstanteVorgabe" }, { Key(SimDict.KonstanteU), G + "KonstanteVorgabe" },
            { Key(SimDict.EnergieBilanz), G + "EnergieBilanz" }, { Key(SimDict.Netz), E + "Netz" }, { Key(SimDict.Inselnetz), E + "Inselnetz" },
            { Key(SimDict.Wechselrichter), E + "Wechselrichter" }, { Key(SimDict.Cluster), E + "Cluster" }, { Key(SimDict.ClusterV2), E + "ClusterV2" },
            { Key(SimDict.MPPTracker), E + "MPPTracker" }, { Key(SimDict.Wechselrichterhochsetzsteller), E + "Hochsetzsteller" },
            { Key(SimDict.PVGenerator), E + "PVGenerator" }, { Key(SimDict.Zusatzgenerator), E + "Zusatzgenerator" },
            { Key(SimDict.Verteiler), E + "Verteiler" }, { Key(SimDict.Verschaltungverteiler), E + "Verteiler" },
            { Key(SimDict.Verbraucher), E + "VerbraucherZeitreiheP" }, { Key(SimDict.Batterie), E + "Batterie" },
            { Key(SimDict.BleiBatterie), E + "BleiBatterie" }, { Key(SimDict.Batteriesystemsteuerung), E + "Batteriesystemsteuerung" },
            { Key(SimDict.VerteilerNetzVerbraucher), E + "VerteilerNetzVerbraucher" }, { Key(SimDict.EinspeiseAbregler), E + "EinspeiseAbregler" },
            // Parts: by type alone; the factory looks them up in their parent's namespace.
            { SimDict.RefPVModul[1], "RefPVModulPVSol" }, { SimDict.RefPVModul2D[1], "RefPVModul2D" }, { SimDict.PVFeld[1], "PVFeld" },
            { SimDict.PVModul[1], "PVModul" }, { SimDict.Leitung[1], "Leitung" }, { SimDict.AnschlussCluster[1], "AnschlussCluster" },
            { SimDict.AnschlussHochsetzsteller[1], "AnschlussHochsetzsteller" }, { SimDict.EnergieBilanzZoneMeteo[1], "BilanzzoneMeteo" },
            { SimDict.EnergieBilanzZonePV[1], "BilanzzonePVFeld" }, { SimDict.EnergieBilanzZoneWR[1], "BilanzzoneWR" },
        };
        /// <summary>
        /// These are constants, so the static dictionary above can use them even though they are
        /// declared after it. Keys must be distinct: the initializer adds each pair, and a repeated
        /// key throws while the class is initialized.
        /// </summary>
        const string G = "QuareTix.SimulationGeneral.", E = "QuareTix.SimulationElectricalSystems.";
        /// <summary>
        /// Joins slots 1 and 2 of a descriptor with '|', e.g. {x, "T", "L"} gives "T|L", the same
        /// form LoadSystem builds from a component's Type and Library.
        /// </summary>
        static string Key(string[] descriptor) { return descriptor[1] + "|" + descriptor[2]; }

        public string LoadSystem(Plant plant, SimulationInfos simConfig)
        {
            string clr;
            // OfType skips any IComponent that is not this project's Component; those, and entries
            // missing from the table, go to the framework unchanged. The rewrite edits the
            // caller's plant in place.
            foreach (Component c in plant.ComponentInterfaces.OfType<Component>())
            {
                if (ClrNames.TryGetValue(c.Type + "|" + c.Library, out clr))
                {
                    // Splits the full name at its last dot: "QuareTix.SimulationGeneral.MeteoData"
                    // gives Library "QuareTix.SimulationGeneral" and Type "MeteoData".
                    c.Library = clr.Substring(0, clr.LastIndexOf('.'));
                    c.Type = clr.Substring(clr.LastIndexOf('.') + 1);
                }
                // Parts of every component are checked, including components whose own labels were
                // not in the table; a match replaces Type with a bare class name.
                foreach (Part part in c.PartInterfaces.OfType<Part>())
                    if (ClrNames.TryGetValue(part.Type, out clr)) part.Type = clr;
            }
            // Returns the framework's string result as is.
            return _simulationFrameworkManager.LoadSystem(plant, simConfig);
        }

        public void ReturnResult<T>(string componentName, string loggingName, out T[] values, out string unitName)
        {
            _simulationFrameworkManager.ReturnResult<T>(componentName, loggingName, out values, out unitName);
        }

        /// <summary>
        /// Called by the framework during a run; it only forwards the two values to the caller's
        /// delegate.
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
        /// Has the same effect as assigning OnSimStep, whose setter already wires the framework.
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

        public void StopSimulation()
        {
            // Only sets the framework's stop flag to true; how a running simulation reacts to it
            // is up to the framework.
            _simulationFrameworkManager.setStop(true);
        }

        public void SetLogging(string componentName, string logName)
        {
            _simulationFrameworkManager.SetLogging(componentName, logName);
        }
    }
}
