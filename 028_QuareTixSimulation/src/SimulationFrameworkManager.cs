using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Xml;
using QuareTix.Simulation;
using QuareTix.Simulation.ObjectInterface;
using QuareTix.Simulation.xmlInterface;
using System.IO;
using System.Globalization;

namespace QuareTix.Simulation
{
    public class SimulationFrameworkManager
    {
        /// <summary>
        /// Progress in tenths of a percent, from 0 to 1000; reset by StartSimulation.
        /// </summary>
        int oldPercent;//to log only when changing
        /// <summary>
        /// -1 means the file size has not been read yet; it is cached after the first read and not
        /// reset when FilePath changes.
        /// </summary>
        long resultFileSize;
        /// <summary>
        /// used to tell caller where simulation results are
        /// </summary>
        public StepDelegate OnSimStep;
        /// <summary>
        /// pause simulation
        /// </summary>
        public ChangeDelegate setPause;
        /// <summary>
        /// stop simulation
        /// </summary>
        public ChangeDelegate setStop;
        private Plant plant;
        private SimulationController simCtrl;
        private string filepath;
        /// <summary>
        /// Column-major cache of the results file: results[i][0] is the title, [1] the unit, then
        /// the values.
        /// </summary>
        private List<List<string>> results;
        /// <summary>
        /// create instance
        /// </summary>
        public SimulationFrameworkManager()
        {
            // Empty handler so OnSimStep can be invoked before any caller subscribes.
            OnSimStep = delegate { };
            // Always null at this point, so the controller always reports steps through
            // OnSimStepToSimManager.
            SimStepDelegate OnSimStepToSimCtrl = null;
            this.simCtrl = new SimulationController();
            if (OnSimStepToSimCtrl == null)
            {
                OnSimStepToSimCtrl = this.OnSimStepToSimManager;
            }
            this.simCtrl.OnSimStep = OnSimStepToSimCtrl;
            setPause = setPauseToSimManager;
            setStop = setStopToSimManager;
            plant = new Plant(new SimulationInfo(false,false));
            resultFileSize = -1;
        }
        /// <summary>
        /// get access to systems plant.
        /// Access only internal because of using power flow solver of opendss
        /// </summary>
        internal Plant InterfacePlant
        {
            get
            {
                return plant;
            }
        }
        /// <summary>
        /// path to file with samples of simulation 
        /// (time,componentname,paramname)
        /// </summary>
        public string FilePath
        {
            get
            {
                return this.filepath;
            }
            set
            {
                this.filepath = value;
                // Null or empty paths leave the controller's result path unchanged, while FilePath
                // still returns the new value.
                if (this.filepath != null && !this.filepath.Equals(""))
                {
                    simCtrl.ResultFilePath = this.filepath;
                }
            }
        }
        /// <summary>
        /// Returns parameters and variables of components
        /// </summary>
        /// <param name="thisAssembly">Executing.GetAssembly()</param>
        /// <returns></returns>
        public static Dictionary<string, IComponent> ComponentsInfo(Assembly thisAssembly)
        {
            List<Component> compList = new List<Component>();
            Dictionary<string, IComponent> componentNames = new Dictionary<string, IComponent>();
            compList.Clear();
            componentNames.Clear();
            SimulationInfo info = new SimulationInfo(false, false);
            Component parent = new ComponentMock("Int.",info);
            string compName;
            List<ISubComponent> subCompList = new List<ISubComponent>();
            foreach (Type type in thisAssembly.GetTypes())
            {
                // Only direct subclasses are picked up; deeper derived types are skipped.
                if (type.BaseType == typeof(Component))
                {
                    compName = type.Name;

                    // Each type needs a (string, SimulationInfo) constructor, otherwise the lookup
                    // returns null and Invoke throws.
                    ConstructorInfo ctorSComponent = type.GetConstructor(new Type[] { typeof(string),typeof(SimulationInfo) });
                    Component component = (Component)ctorSComponent.Invoke(new object[] { compName,info });
                    compList.Add(component);
                }
                if (type.BaseType == typeof(SubComponent))
                {
                    compName = type.Name;

                    ConstructorInfo ctorSComponent = type.GetConstructor(new Type[] { typeof(Component), typeof(string) });
                    // The SubComponent constructor adds itself to parent.SubComponents; the
                    // iteration below relies on that, not on subCompList.
                    SubComponent component = (SubComponent)ctorSComponent.Invoke(new object[] { parent, compName });
                    subCompList.Add(component);
                }
            }
            foreach (Component comp in compList)
            {
                foreach (SubComponent subComp in parent.SubComponents)
                {
                    if (subComp.TypesOfComponentThatUseThisClass.Contains(comp.GetType()))
                    {
                         // The same subcomponent instance is shared by every component type that
                         // lists it.
                         comp.SubComponents.Add(subComp);
                    }
                }
            }
            foreach (Component comp in compList)
            {
                // Keyed by type name, so two component types with the same name would make Add
                // throw.
                componentNames.Add(comp.Name, comp);
            }
            return componentNames;
        }
        /// <summary>
        /// load system to be simulated
        /// Used from simulation.exe
        /// </summary>
        /// <param name="pathToXMLFile">if solved with opendss path has to be to opendss anyway</param>
        public void LoadSystem(string pathToXMLFile)
        {
            XmlDocument xmlPlant = new XmlDocument();
            // No resolver, so external DTDs and entities are not fetched while loading.
            xmlPlant.XmlResolver = null;
            xmlPlant.Load(pathToXMLFile);
            this.LoadSystem(xmlPlant);
        }
       
        /// <summary>
        /// load system to be simulated
        /// Used from powerfactory plugin
        /// </summary>
        /// <param name="plant">Plant as xmldoc</param>
        public void LoadSystem(XmlDocument plant)
        {
            XMLConverter conv = new XMLConverter();
            try
            {
                this.plant = conv.XML2Plant(plant);

            }
            catch (Exception e)
            {
                // Exceptions of types selected by Wrap are replaced with a generic message and the
                // original is lost; the others are rethrown.
                if (ExceptionHandling.Wrap(e.GetType()))
                {
                    throw new Exception("Error while reading from file");
                }
                else
                {
                    // A bare "throw e" resets the stack trace to this line.
                    throw e;
                }
            }
        }

        public string LoadSystem(IPlant plant,ISimulationInfos simInfos)
        {
            InterfaceConverter conv = new InterfaceConverter();
            string hash = "";
            try
            {
                this.plant = conv.Interface2SimulationPlant(plant,simInfos);
                XMLConverter xconv = new XMLConverter();
                hash = xconv.PlantToHash(this.plant);
            }
            catch (Exception e)
            {
                if (ExceptionHandling.Wrap(e.GetType()))
                {
                    throw new Exception("Error while reading from file");
                }
                else
                {
                    throw e;
                }
            }
            // The conversion can leave large temporary graphs, which are collected before
            // returning.
            System.GC.Collect();
            return hash;
        }
        /// <summary>
        /// Set Logging for line with specific name to set Log for result file
        /// </summary>
        /// <param name="componentName">name of line to log</param>
        /// <param name="logName">type which state variable has to be logged</param>
        public void SetLogging(string componentName, string logName)
        {
            Component comp = plant.GetComponent(componentName);
            // A state variable takes precedence; a port is tried only if no state variable has
            // that name. If neither matches, nothing happens.
            StateVariable compSV = comp.TryToGetStateVariable(logName);
            if (compSV != null)
            {
                compSV.LogThis = true;
            }
            else
            {
                Port compPort = comp.TryToGetPort(logName);
                if (compPort != null)
                {
                    compPort.LogThis = true;
                }
            }
        }

        /// <summary>
        /// set value f specific parameter of specific line
        /// if problems occured or logging was set for variable use full interconnectionpossibility.
        /// of method below
        /// </summary>
        /// <param name="componentName">name of line whose parameter shall be erased</param>
        /// <param name="parameterName">type of parameter</param>
        /// <param name="value">already in siunits ggf. transformed by the frontend</param>
        public void ChangeParameter(string componentName, string parameterName, string value)
        {
            Component comp = plant.GetComponent(componentName);
            Parameter par = comp.GetParameter(parameterName);
            par.SetValueFromString(value);
        }

        /// <summary>
        /// set value f specific parameter of component
        /// </summary>
        /// <param name="componentName">name of component whose parameter shall be erased</param>
        /// <param name="parameterName">type of parameter</param>
        /// <param name="value">already in siunits ggf. transformed by the frontend</param>
        internal void ChangeParameterOfSubcomponent(string componentName, string subComponentName, string parameterName, string value)
        {
            Component comp = plant.GetComponent(componentName);
            // FirstOrDefault may return null; the resulting NullReferenceException is turned into
            // the message below.
            SubComponent subcomp = comp.SubComponents.FirstOrDefault(sc => sc.Name.Equals(subComponentName));
            try
            {
                Parameter par = subcomp.GetParameter(parameterName);
                par.SetValueFromString(value);
            }

            catch(NullReferenceException)
            {
                throw new SimulationFrameworkException("Can not find subcomponent "+subComponentName+" in component "+componentName+".");
            }
        }
        /// <summary>
        /// set start and endtime of simulation 
        /// </summary>
        /// <param name="startTime">start time in [s]</param>
        /// <param name="stopTime">stop time in [s]</param>
        public void SetSimulationInfoMinTimeStep(int startTime, int stopTime, int logInterval,int minStepSize,int maxStepSize)
        {
            plant.Info.SetTimeControler(new TimeController(startTime,stopTime,logInterval,minStepSize,maxStepSize));
        }

        /// <summary>
        /// Return plant of framework in xml-format instead of results
        /// or include into results
        /// </summary>
        /// <returns>XmlDocument in new internal xml format</returns>
        public XmlDocument GetXML()
        {
            XMLConverter conv = new XMLConverter();
            try
            {
                return conv.Plant2XML(plant);
            }
            catch (Exception e)
            {
                if (ExceptionHandling.Wrap(e.GetType()))
                {
                    throw new Exception("Error while writing to file");
                }
                else
                {
                    throw e;
                }
            }
        }
        /// <summary>
        /// get results
        /// </summary>
        /// <returns>List of Arrays(dictionary[componentname_statevariblename,value])</returns>
        public List<object[]> ReturnResultsWithSumHeader()
        {
            List<object[]> resultsToReturn = new List<object[]>();
            try
            {
                // The argument passed to ReturnTimeDataAsArray is 2 here and 0 in ReturnResults;
                // the time rows come before the plant rows in both.
                resultsToReturn.AddRange(plant.Info.ReturnTimeDataAsArray(2));
                resultsToReturn.AddRange(plant.ReturnResultsAsArrayListWithSumHeader());
            }
            catch (Exception e)
            {
                if (ExceptionHandling.Wrap(e.GetType()))
                {
                    throw new Exception("Error while collecting results");
                }
                else
                {
                    throw e;
                }
            }
            return resultsToReturn;
        }
        /// <summary>
        /// get results
        /// </summary>
        /// <returns>List of Arrays(dictionary[componentname_statevariblename,value])</returns>
        public List<object[]> ReturnResults()
        {
            List<object[]> resultsToReturn = new List<object[]>();
            try
            {
                resultsToReturn.AddRange(plant.Info.ReturnTimeDataAsArray(0));
                resultsToReturn.AddRange(plant.ReturnResultsAsArrayList());
            }
            catch (Exception e)
            {
                if (ExceptionHandling.Wrap(e.GetType()))
                {
                    throw new Exception("Error while collecting results");
                }
                else
                {
                    throw e;
                }
            }
            return resultsToReturn;
        }
        /// <summary>
        /// return file as file
        /// </summary>
        /// <returns>true if the results file was smaller than 100MB and read into memory,
        /// else the column is read directly from the file</returns>
        public bool ReturnResult<T>(string componentName, string resultName, out T[] values, out string unitName)
        {
            bool smartMethodUsed = false;
            if (results == null)
            {
                if (resultFileSize == -1)
                {
                    // Reads the size of filepath, while the load below uses
                    // simCtrl.ResultFilePath.
                    resultFileSize = new FileInfo(filepath).Length;
                }
                // Files under 104857600 bytes are loaded completely and cached; larger ones are
                // scanned again for each column requested.
                if (resultFileSize < 100 * 1024 * 1024) //smaller than 100 MB
                {
                    results = GetResultsFile(simCtrl.ResultFilePath);
                }
            }
            if (results != null)
            {
                smartMethodUsed = true;
                //lets find a column with appropriate Title
                int indexOfColumnToReturn = -1;
                for (int i = 0; i < results.Count; i++)
                {
                    if (results[i][0].Equals(componentName + "_" + resultName))
                    {
                        indexOfColumnToReturn = i;
                        break;
                    }
                }
                // With no matching title, no values and no unit are returned.
                if (indexOfColumnToReturn == -1)
                {
                    values = new T[0];
                    unitName = "";
                    return smartMethodUsed;
                }
                unitName = results[indexOfColumnToReturn][1];
                List<T> valuesTemp = new List<T>();
                for (int i = 2; i < results[indexOfColumnToReturn].Count; i++)
                {
                    string value = results[indexOfColumnToReturn][i];
                    // Empty cells become 0 before conversion; number parsing is
                    // culture-independent.
                    value = value.Equals("") ? "0" : value;
                    valuesTemp.Add((T)Convert.ChangeType(value, typeof(T), CultureInfo.InvariantCulture));
                }
                values = valuesTemp.ToArray();
                // Clears the temporary list right after copying it to the array.
                valuesTemp.Clear();
            }
            else
            {
                // The result file is parsed again on every call on this path.
                values = GetResultsColumnOfFile<T>(this.filepath, componentName, resultName, out unitName).ToArray();
            }
            return smartMethodUsed;
        }
        /// <summary>
        /// return file as file
        /// </summary>
        /// <returns>results of simulation in an array of lists</returns>
        public List<List<string>> GetResultsFile()
        {
             return GetResultsFile(this.filepath); 
        }
        /// <summary>
        /// gets one specific column from a file
        /// </summary>
        /// <param name="componentName">name of component</param>
        /// <param name="resultName">name of parameter</param>
        /// <param name="unitName">name of unit</param>
        /// <returns>column of specific parameter</returns>
        public static List<T> GetResultsColumnOfFile<T>(string path,string componentName, string resultName, out string unitName)
        {
            using (FileStream fsSource = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (BufferedStream bs = new BufferedStream(fsSource))
            using (StreamReader sr = new StreamReader(bs))
            {
                // Results are semicolon separated: header titles first, units second, then one
                // line per sample.
                char separator = Convert.ToChar(";");
                string line;
                int columnToReturn = -1;
                unitName = "";
                bool unitLineRead = false;
                List<T> columnValues = new List<T>();
                // Reading stops at the first empty line or at end of file.
                while ((line = sr.ReadLine()) != "")
                {
                    if (line == null)
                    {
                       break;
                    }
                    string[] split = line.Split(separator);
                    if (columnToReturn == -1)
                    {
                        //lets find a column with appropriate componentname and searchname
                        for (int i = 0; i < split.Length; i++)
                        {
                            if (split[i].Equals(componentName + "_" + resultName))
                            {
                                columnToReturn = i;
                                break;
                            }
                        }
                        // With no matching title, no values and no unit are returned.
                        if (columnToReturn == -1)
                        {
                            return columnValues;
                        }
                    }
                    else if (!unitLineRead)
                    {
                        //unit is in second line
                        unitName = split[columnToReturn];
                        unitLineRead = true;
                    }
                    else
                    {
                        // Empty cell counts as 0; a row shorter than columnToReturn throws
                        // IndexOutOfRange.
                        string value = split[columnToReturn].ToString(CultureInfo.InvariantCulture).Equals("") ? "0" : split[columnToReturn].ToString(CultureInfo.InvariantCulture);
                        columnValues.Add((T)Convert.ChangeType(value, typeof(T),CultureInfo.InvariantCulture));
                    }
                }
                return columnValues;
            }
        }
        /// <summary>
        /// gets all results
        /// </summary>
        /// <param name="path">path to file</param>
        /// <returns>results of simulation in an array of lists</returns>

        public static List<List<string>> GetResultsFile(string path)
        {
            List<List<string>> results = new List<List<string>>();
            using (FileStream fsSource = File.Open(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            using (BufferedStream bs = new BufferedStream(fsSource))
            using (StreamReader sr = new StreamReader(bs))
            {
                char separator = Convert.ToChar(";");
                string line;
                // Same stop rule: first empty line or end of file.
                while ((line = sr.ReadLine()) != "")
                {
                    if (line == null)
                    {
                        break;
                    }
                    string[] split = line.Split(separator);
                    // The first line creates one list per column; later lines append by position.
                    if (results.Count == 0)
                    {
                        foreach (string part in split)
                        {
                            List<string> temp = new List<string>();
                            temp.Add(part);
                            results.Add(temp); 
                        }
                    }
                    else
                    {
                        for (int i = 0; i < split.Length; i++)
                        {
                            // A line with more fields than the header throws; fewer fields leave
                            // the later columns shorter.
                            results[i].Add(split[i]);
                        }
                    }

                }
                return results;
            }
        }
        /// <summary>
        /// Clears the memory
        /// </summary>
        public void ResetResultsFile()
        {
            results = null;
            GC.Collect();
        }
        /// <summary>
        /// get list of resulttimes
        /// </summary>
        /// <returns>list of resulttimes in file</returns>
        public bool ReturnResultTime(out double[] time)
        {
            string test;
            // An empty component name makes the searched title "_time_s".
            return this.ReturnResult("", "time_s", out time, out test);
        }
        /// <summary>
        /// start simulation in simulationengine
        /// </summary>
        public void StartSimulation()
        {
            plant.Info.Pause = false;
            plant.Info.Stop = false;
            oldPercent = 0;
            // Drops the cached results so reads after this run load the new file.
            results = null;
            this.simCtrl.Simulate(this.plant);
            // Copied back after the run so result reads use the controller's path.
            this.FilePath = this.simCtrl.ResultFilePath;
        }
        /// <summary>
        /// brige from delegate to system
        /// </summary>
        /// <param name="pause">state of pausing simulation</param>
        private void setPauseToSimManager(bool pause)
        {
            this.plant.Info.Pause = pause;
        }
        /// <summary>
        /// brige from delegate to system
        /// </summary>
        private void setStopToSimManager(bool stop)
        {
            this.plant.Info.Stop = stop;
        }

        /// <summary>
        /// Length of simulation
        /// </summary>
        public int SimulationLength
        {
            get
            {
                // Rounded up to whole seconds; for example 0 to 3600.5 gives 3601.
                return (int)Math.Ceiling( (this.plant.Info.StopTime - this.plant.Info.StartTime));
            }
        }
        /// <summary>
        /// length of one interval
        /// </summary>
        public int SimulationStepLength 
        {
            get
            {
                return (int)Math.Ceiling((this.plant.Info.LogInterval));
            }
        }
        /// <summary>
        /// text of next iterationstep in simulationinfo as string
        /// </summary>
        public string SimulationTimeTplus1
        {
            get
            {
                return this.plant.Info.Bis;
            }
        }

        /// <summary>
        /// it's needed for showing simulation status by setting 
        /// progressbar value at value
        /// and seting time
        /// </summary>
        private void OnSimStepToSimManager()
        {
            SimulationInfo info = this.plant.Info;
            // get time as  calculation base from plant 
            int newPercent = (int)Math.Floor((info.SimulationTime - info.StartTime) * 1000
                / (info.StopTime - info.StartTime));
            //only if new value it is changed to have less load
            if (newPercent > oldPercent)
            {
                string day = info.DayOfSimulation(info.SimulationTime - info.StartTime).ToString();
                this.OnSimStep(newPercent, day);
                this.oldPercent = newPercent;
            }
        }

        /// <summary>
        /// placeholder parent for subcomponents while collecting component infos
        /// </summary>
        private class ComponentMock : Component
        {
            public ComponentMock(string name, SimulationInfo info) : base(name, info)
            {
            }

            protected internal override SimulationStatus SimulateTimeStep(ref double? time, ref double? stepSize)
            {
                // Does no simulation work; this instance is never meant to be stepped.
                return SimulationStatus.Waiting;
            }
        }
    }
}
