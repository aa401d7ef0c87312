/*
 * Holds what a simulation run records: numeric log channels, text info channels, and a container
 * grouping both lists with direct result callbacks keyed by SimulationResult. Each channel stores
 * its component name, logging name and signal name, plus a Values array for the last logged
 * values.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.Simulation;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Simulation
{
    public class SimulationManagerLogging
    {
        public Guid Id;
        public string ComponentName;
        public string LoggingName;
        public string UnitName;
        public string SignalName;
        /// <summary>
        /// Set only through the constructors; the two-argument constructor passes 0.
        /// </summary>
        public int DecimalPlaces { get; private set; }
        public bool ExportInCsv;
        /// <summary>
        /// Zum direkten Zurückschreiben der Simulationsergebnisse in andere Objekte 
        /// dieser Wert enthält die letzten Werte, die geloggt wurden
        /// </summary>
        public double[] Values;

        /// <summary>
        /// Chains to the three-argument constructor, which first derives SignalName from name and
        /// logging; this body then replaces it with the given signalName.
        /// </summary>
        public SimulationManagerLogging(string name, string logging, string signalName, int decimalPlaces)
            : this(name, logging, decimalPlaces)
        {
            SignalName = signalName;
        }

        public SimulationManagerLogging(string name, string logging)
            : this(name, logging, 0)
        {
        }

        /// <summary>
        /// Builds SignalName by joining component and logging with a dot, e.g. name "Inverter" and
        /// logging "Power" give "Inverter.Power". Id, UnitName and Values are not set here and keep
        /// their default values. ExportInCsv starts true on every constructor path and stays so
        /// unless changed afterwards.
        /// </summary>
        public SimulationManagerLogging(string name, string logging, int decimalPlaces)
        {
            ComponentName = name;
            LoggingName = logging;
            SignalName = name + "." + logging;
            DecimalPlaces = decimalPlaces;

            ExportInCsv = true;
        }
    }

    public class SimulationManagerInfoLogging
    {
        public string ComponentName;
        public string LoggingName;
        public string UnitName;
        public string SignalName;
        /// <summary>
        /// Zum direkten Zurückschreiben der Simulationsergebnisse in andere Objekte 
        /// dieser Wert enthält die letzten Werte, die geloggt wurden
        /// </summary>
        public string[] Values;

        /// <summary>
        /// Unlike SimulationManagerLogging, the signal name is taken as given rather than derived
        /// from name and logging.
        /// </summary>
        public SimulationManagerInfoLogging(string name, string logging, string signalName)
        {
            ComponentName = name;
            LoggingName = logging;
            SignalName = signalName;
        }
    }

    public class SimulationManagerResult
    {
        public Dictionary<SimulationResult, ResultsDelegate> DirectResultsList { get; set; }
        public List<SimulationManagerLogging> Loggings { get; set; }
        public List<SimulationManagerInfoLogging> InfoLoggings { get; set; }

        /// <summary>
        /// Starts with empty collections so a new result never holds null lists, though the public
        /// setters can still replace them.
        /// </summary>
        public SimulationManagerResult()
        {
            DirectResultsList = new Dictionary<SimulationResult, ResultsDelegate>();
            Loggings = new List<SimulationManagerLogging>();
            InfoLoggings = new List<SimulationManagerInfoLogging>();
        }
    }
}
