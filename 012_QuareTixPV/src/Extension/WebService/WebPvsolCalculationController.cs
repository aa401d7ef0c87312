/*
 * Builds a photovoltaic yield estimate from a simulation XML file and returns it through
 * CalcultionOutput. CalculatePlant copies the XML input into the temp directory and calls
 * SetInputFiles. SetInputFiles finds the weather file for the chosen location, loads its header
 * and time steps into the two private wbv properties, and writes temperature, radiation, location
 * and module angles into the copy. The saved copy is then loaded into the simulation framework and
 * run. The summed result is scaled into an annual yield and a CO2 figure. The public Write methods
 * read state that only SetInputFiles fills, so they must run after it.
 */
using System;
using System.IO;
using System.Xml;
using System.Xml.Linq;
using System.Linq;
using System.Collections.Generic;
using QuareTix.Common;
using QuareTix.Common.Logger;
using QuareTix.Simulation;

namespace QuareTix.PV.Extension.WebService
{
    public class WebPvsolCalculationController
    {
        #region Fields

        CalculationInput CalculationInput { get; set; }

        public int ErrorCode { get; set; }

        public CalcultionOutput CalcultionOutput { get; set; }

        private WbvContent InMemoryWbvFile { get; set; }

        private WbvFile WbvFileInMemory { get; set; }

        private IAlsavexLogger FwLogger { get; set; }

        const string WbvFileName = "Frankfurt_Main.wbv";

        #endregion

        #region [Methodes]

        #region [Constructor]

        /// <summary>
        /// Initializes a new instance of the <see cref="WebPvsolCalculationController"/> class.
        /// </summary>
        /// <param name="calculationInput">The calculation input.</param>
        public WebPvsolCalculationController(
            CalculationInput calculationInput,
            IAlsavexLogger looger)
        {
            FwLogger = looger;

            CalculationInput = calculationInput;
            // The output object exists from construction, but its values are only set when
            // CalculatePlant finishes without an exception.
            CalcultionOutput = new CalcultionOutput();
        }

        #endregion

        /// <summary>
        /// Gets the name of the weather file.
        /// </summary>
        /// <returns>Path of the weather file.</returns>
        private string GetWbvFileName()
        {
            // Used as the fallback when no line of the meteo info file matches the location.
            string weatherFileName = StringTable.Functions.GetString(304);

            string meteoInfoFile = Path.Combine(CalculationInput.DatabaseDir, CalculationInput.MeteoInfoFile);

            using (StreamReader reader = File.OpenText(meteoInfoFile))
            {
                string line = null;
                while ((line = reader.ReadLine()) != null)
                {
                    // RemoveEmptyEntries drops empty fields, so a line with a blank column shifts
                    // later columns left and may match the wrong index.
                    string[] columns = line.Split(new string[] { StringTable.Functions.GetString(344) },
                        StringSplitOptions.RemoveEmptyEntries);

                    // Only lines with at least five columns are checked: column 1 is matched
                    // against MeteoLocationName and column 4 holds the file name. The first match
                    // wins.
                    if (columns.Count() > 4)
                    {
                        if (columns[1].Equals(CalculationInput.MeteoLocationName))
                        {
                            weatherFileName = columns[4];
                            break;
                        }
                    }
                }
            }

            return Path.Combine(CalculationInput.DatabaseDir, weatherFileName);
        }

        /// <summary>
        /// Calculates the power plant.
        /// </summary>
        public void CalculatePlant()
        {
            try
            {
                // The input file is copied and edited, so the file at XmlInputFile itself is left
                // unchanged; an existing copy in TempDir is overwritten.
                var WorkFile = Path.Combine(CalculationInput.TempDir, Path.GetFileName(CalculationInput.XmlInputFile));
                var SiteListfile = CalculationInput.XmlInputFile;

                try
                {
                    SimulationFrameworkManager simUmgebung = new SimulationFrameworkManager();

                    File.Copy(SiteListfile, WorkFile, true);
                    var xDocument = XDocument.Load(WorkFile);

                    SetInputFiles(xDocument);

                    // The edits must be saved before the XmlDocument below reads the same path, or
                    // the simulation runs on the unedited values.
                    xDocument.Save(WorkFile);

                    //****Berechnung
                    XmlDocument doc = new XmlDocument();
                    // With no resolver, external resources referenced by the XML are not fetched
                    // while loading.
                    doc.XmlResolver = null;

                    ExceptionHandling.CurrentPolicy = ExceptionPolicy.ThrowException;
                    doc.Load(WorkFile);
                    simUmgebung.LoadSystem(doc);
                    simUmgebung.StartSimulation();

                    string Unit = "";
                    string res3 = "";
                    double[] res4 = null;
                    double res1 = 0;

                    //Jahresertrag
                    simUmgebung.ReturnResult<double>(StringTable.Functions.GetString(350), StringTable.Functions.GetString(362), out res4, out Unit);
                    // Adds every value of the returned series into res1.
                    res4.ToList().ForEach(m => res1 += m);

                    double divider = 1;

                    // The scale factor is the ratio of the requested module to the database
                    // module, by area when an area is given, else by efficiency. It never falls
                    // below 1. Example: area 20 against a database area of 10 gives 2; efficiency
                    // 0.18 against 0.20 gives 0.9, which is raised to 1.
                    if (CalculationInput.PvModuleArea > 0d)
                    {
                        divider = CalculationInput.PvModuleArea / CalculationInput.PvModuleAreaDb;
                    }
                    else
                    {
                        divider = CalculationInput.PvModuleEfficiency / CalculationInput.PvModuleEfficiencyDb;
                    }
                    if (divider < 1)
                    {
                        divider = 1;
                    }

                    // 3.6E6 is the number of joules in one kWh. Example: res1 = 7.2E9 with divider
                    // 2 gives 2 × 7.2E9 / 3.6E6 = 4000.
                    CalcultionOutput.AnualYield = AlsavexExtensionMethods.Round(divider * res1 / 3.6E6, 0); //kWh

                    //CO-Einsparung | refering VDEW
                    CalcultionOutput.Co2Savings = AlsavexExtensionMethods.Round(divider * (res1 * .886) / 3.6E6, 0);
                }
                finally
                {
                }
            }
            catch (Exception)
            {
                // Marks the failure for callers, then rethrows the original exception.
                ErrorCode = -1;

                throw;
            }
        }

        private double ConvertToRadians(double angle)
        {
            // Example: 180 degrees gives π, and 90 gives π/2.
            double rad = ((angle) * Math.PI / 180.0);
            return rad;
        }

        #region [XmlInputFile]

        /// <summary>
        /// Sets the input files.
        /// </summary>
        /// <param name="xDocument">The x document.</param>
        private void SetInputFiles(XDocument xDocument)
        {
            // -- Read required wbv file from database
            string wbvFile = Path.Combine(CalculationInput.DatabaseDir, GetWbvFileName());

            // Sets the header and the time-step content that the Write methods below read.
            this.WbvFileInMemory = WbvFileReader.GetFileContent(wbvFile);
            this.InMemoryWbvFile = WbvFileInMemory.Content;

            // Searches only the grandchildren of the document, not deeper levels. The first
            // matching element is used as the parent for the three lookups below.
            XElement xe = xDocument.Elements().Elements().FirstOrDefault(a => a.Name.LocalName.Equals(StringTable.Functions.GetString(674)));

            #region [Write Temperature, Radiation]

            XElement xElement = XelementFromString(xe, StringTable.Functions.GetString(368));
            WriteTemperature(xElement);
            WriteRadiation(xElement);

            #endregion

            #region [Write Location]

            xElement = XelementFromString(xe, StringTable.Functions.GetString(390));
            WriteAngel(xElement);

            #endregion

            #region [PV Module Angel]

            xElement = XelementFromString(xe, StringTable.Functions.GetString(416));
            WritePvModuleAngle(xElement);

            #endregion
        }

        /// <summary>
        /// Writes the temperature.
        /// </summary>
        public void WriteTemperature(XElement xe)
        {
            List<string> stringValue = new List<string>();
            var timeSteps = InMemoryWbvFile.TimeSteps;

            int counter = 0;

            foreach (TimeStep item in timeSteps)
            {
                // Adding 273.15 turns Celsius into Kelvin.
                string emptyString = (273.15 + item.T).ToInvString();

                // Every value except the last gets a separator, so the joined string has none at
                // the end. Example: three steps give "v1<sep>v2<sep>v3".
                if (counter < timeSteps.Count() - 1)
                    emptyString += StringTable.Functions.GetString(454);

                stringValue.Add(emptyString);

                counter++;
            }

            XElement valueNode = XelementFromString(xe, StringTable.Functions.GetString(462));
            valueNode.Value = string.Concat(stringValue);
        }

        /// <summary>
        /// Writes the radiation.
        /// </summary>
        public void WriteRadiation(XElement xe)
        {
            List<string> stringValue = new List<string>();

            stringValue.Clear();

            var timeSteps = InMemoryWbvFile.TimeSteps;

            int counter = 0;

            foreach (var item in timeSteps)
            {
                // Radiation values are written unchanged, using the same separator scheme as the
                // temperature values.
                string emptyString = item.G.ToInvString();

                if (counter < timeSteps.Count() - 1)
                    emptyString += StringTable.Functions.GetString(486);

                stringValue.Add(emptyString);

                counter++;
            }
           
            XElement valueNode = XelementFromString(xe, StringTable.Functions.GetString(494));
            valueNode.Value = String.Concat(stringValue);
        }

        /// <summary>
        /// Writes the angel.
        /// </summary>
        public void WriteAngel(XElement xe)
        {
            var result = XelementFromString(xe, StringTable.Functions.GetString(522));
            // The latitude and longitude in the weather file header are stored in degrees and
            // written in radians.
            result.Value = ConvertToRadians(WbvFileInMemory.Header.Lat).ToInvString();

            result = XelementFromString(xe, StringTable.Functions.GetString(548));
            result.Value = ConvertToRadians(WbvFileInMemory.Header.Lon).ToInvString();

            result = XelementFromString(xe, StringTable.Functions.GetString(574));
            // The third element gets a fixed value from the string table instead of data from the
            // weather file.
            result.Value = StringTable.Functions.GetString(594);
        }

        /// <summary>
        /// Writes the pv module angle.
        /// </summary>
        public void WritePvModuleAngle(XElement xe)
        {
            var result = XelementFromString(xe, StringTable.Functions.GetString(602));
            // Inclination and azimuth come from the calculation input, not from the weather file,
            // and are converted from degrees to radians.
            result.Value = ConvertToRadians(CalculationInput.PvModulesInclination).ToInvString();

            result = XelementFromString(xe, StringTable.Functions.GetString(646));
            result.Value = ConvertToRadians(CalculationInput.PvModulesAzimut).ToInvString();
        }

        public XElement XelementFromString(XElement xe, string searchString)
        {
            // Returns the first direct child that has any attribute whose value equals
            // searchString, or null if there is none. Callers assign .Value to the result
            // directly, so a missing element raises NullReferenceException.
            return xe.Elements()
                  .Where(e => (e.Attributes().FirstOrDefault(a => a.Value.Equals(searchString)) != null))
                  .Select(a => a).FirstOrDefault();
        }

        #endregion

        #endregion

    }
}
