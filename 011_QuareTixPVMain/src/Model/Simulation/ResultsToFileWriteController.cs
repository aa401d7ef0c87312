/*
 * Exports simulation results to a delimited text file. RememberResultGroups first fills static
 * maps from the result groups: export names to signal names, plus monthly and yearly SI values.
 * WriteResultsToFile then reads the tab-separated hourly results file line by line and rewrites it
 * into the target file. The first header line selects the mapped columns and renames them. The
 * second writes converted units, followed by a yearly row and twelve monthly rows, and each later
 * line becomes an hourly row. Because the maps are shared static state, RememberResultGroups must
 * run before any export.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.IO;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Main.Model.Serialization;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.Model.Simulation
{
    public class ResultsToFileWriteController
    {
        #region private Variables

        /// <summary>
        /// Result groups from the last non-null RememberResultGroups call; all three mapping
        /// builders iterate over it.
        /// </summary>
        private static List<SimulationManagerResult> results;

        /// <summary>
        /// mapping of the complete component and logging name and the variable in the simulation
        /// </summary>
        private static Dictionary<string, string> namesToLoggingVariablesMap;

        /// <summary>
        /// monthly values of the corresponding logging (depending on the mapping) in si base)
        /// </summary>
        private static Dictionary<string, double[]> namesToMonthlyValuesMap;

        /// <summary>
        /// yearly value of the corresponding logging (depending on the mapping) in si base)
        /// </summary>
        private static Dictionary<string, double> namesToYearlyValuesMap;

        #endregion

        #region public Methods

        /// <summary>
        /// Streams the hourly file into fileName, using the first two input lines to fix which
        /// columns survive and how they are labelled. Requires RememberResultGroups to have run,
        /// since the name line looks every column up in namesToLoggingVariablesMap and the yearly
        /// and monthly rows read the other two maps.
        /// </summary>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public static void WriteResultsToFile(string fileName, ExportOptions exportOptions)
        {
            //When file already exists, it is deleted
            if (File.Exists(fileName)) { File.Delete(fileName); }

            //paths of the result files
            string hourlyfilepath = ConfigInfo.SimResultsHourlyPath;

            // Column bookkeeping is filled by the two header lines and reused for every value
            // line: names holds all header names in column order, loggingVariables holds only the
            // mapped ones, and notWantedOutput holds the column indexes to drop.
            List<string> names = new List<string>();
            List<string> loggingVariables = new List<string>();
            // wantedOutputNames ends up with every raw unit-line entry, and wantedOutputUnits with
            // the raw units of the kept columns only, including the hour column.
            List<string> wantedOutputNames = new List<string>();
            List<string> wantedOutputUnits = new List<string>();
            List<int> notWantedOutput = new List<int>();

            // The conversion settings are read once and applied to the yearly, monthly and hourly
            // values alike.
            double energyFactor = exportOptions.GetEnergyFactor();
            double temperatureOffset = exportOptions.GetTemperatureOffset();
            string listSeparator = exportOptions.ListSeparator;
            string nextLine = Environment.NewLine;

            // Hourly data
            using (FileStream hourlyStreamWrite = File.Open(fileName, FileMode.CreateNew))
            {
                using (BufferedStream hourlyBufferedStreamWrite = new BufferedStream(hourlyStreamWrite))
                {
                    using (StreamWriter hourlyStreamWriteHourdata = new StreamWriter(hourlyBufferedStreamWrite, Encoding.UTF8))
                    {
                        // The source is opened read-only with FileShare.ReadWrite, so the open
                        // still succeeds while another handle has the hourly file open for
                        // writing.
                        using (FileStream hourlyStreamRead = File.Open(hourlyfilepath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                        {
                            using (BufferedStream hourlyBufferedStreamRead = new BufferedStream(hourlyStreamRead))
                            {
                                using (StreamReader hourlyStreamReadHourdata = new StreamReader(hourlyBufferedStreamRead))
                                {
                                    const int headerNamesLine = 0;
                                    const int headerUnitsLine = 1;
                                    const int firstValueLine = 2;

                                    // Input columns are always split on tabs; listSeparator only
                                    // affects the output.
                                    char tchar = Convert.ToChar("\t");

                                    string line;
                                    int lineCount = 0;

                                    // Reading stops at the first empty line, or at end of file
                                    // when ReadLine returns null; nothing after an empty line is
                                    // copied.
                                    while ((line = hourlyStreamReadHourdata.ReadLine()) != "")
                                    {
                                        if (line == null) { break; }

                                        StringBuilder modLine = new StringBuilder();

                                        string[] entries = line.Split(tchar);

                                        // The names.Count check makes the header handling run at
                                        // most once, because names only grows here.
                                        if (names.Count == 0 && lineCount == headerNamesLine) //read the variable names in first line and write the new headers
                                        {
                                            modLine.Append(OperationsWithHourlyNameLine(entries, ref names, ref loggingVariables, ref notWantedOutput, listSeparator));
                                        }

                                        // The units row, a blank line, the yearly row, a blank
                                        // line and twelve monthly rows are all built into this one
                                        // output entry. The monthly block ends with a newline and
                                        // the write adds another, which leaves one empty line
                                        // before the hourly rows.
                                        if (wantedOutputNames.Count == 0 && lineCount == headerUnitsLine) //read the units
                                        {
                                            modLine.Append(OperationsWithHourlyUnitLine(entries, ref wantedOutputNames, ref wantedOutputUnits, notWantedOutput, exportOptions) + nextLine + nextLine);

                                            modLine.Append(OperationsWithYearlyValueLine(loggingVariables, wantedOutputUnits, energyFactor, temperatureOffset, listSeparator, nextLine) + nextLine + nextLine);

                                            modLine.Append(OperationsWithMonthlyValueLine(loggingVariables, wantedOutputUnits, energyFactor, temperatureOffset, listSeparator, nextLine));
                                        }

                                        // Value lines rely on the column indexes fixed by the two
                                        // header lines.
                                        if (lineCount >= firstValueLine) //read the values and write new lines in file
                                        {
                                            modLine.Append(OperationsWithHourlyValueLine(entries, names, wantedOutputNames, notWantedOutput, energyFactor, temperatureOffset, listSeparator));
                                        }

                                        // Every processed input line produces output ending in a
                                        // newline.
                                        hourlyStreamWriteHourdata.Write(modLine.ToString() + nextLine);

                                        lineCount++;
                                    }

                                    hourlyStreamWriteHourdata.Close(); hourlyStreamReadHourdata.Close();
                                    hourlyBufferedStreamRead.Close(); hourlyBufferedStreamWrite.Close();
                                    hourlyStreamRead.Close(); hourlyStreamWrite.Close();
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// reads the hourly names line and writes it in a seperate line as new header
        /// </summary>
        /// <param name="entries">the split entries of the read hourly name line</param>
        /// <returns>the hourly header names line</returns>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string OperationsWithHourlyNameLine(string[] entries, ref List<string> names, ref List<string> loggingVariables, ref List<int> notWantedOutput, string listSeparator)
        {
            // Every header entry goes into names so that value lines can index by column. The hour
            // column is kept under a localized label, mapped columns are kept under their signal
            // name, and any other index goes into notWantedOutput. Example: headers [Stunde, A, X]
            // with only A mapped give names [Stunde, A, X], loggingVariables [A] and
            // notWantedOutput [2].
            StringBuilder name = new StringBuilder();

            // Applied as a regular expression; matches are removed from the signal name before it
            // becomes a header.
            string signalNamePattern = "SIGNAL_NAME_PATTERN";

            Dictionary<string, string> namesMap = namesToLoggingVariablesMap;

            //write all names in one string including a name-check if it is wanted
            for (int i = 0; i < entries.Length; i++)
            {
                string str = entries[i];

                names.Add(str);

                // The hour column is neither added to loggingVariables nor dropped, so it stays in
                // the output without a map entry.
                if (str.Equals("Stunde"))
                {
                    name.Append(Resources.RS_Zeit + listSeparator);
                    continue;
                }   

                if (namesMap.ContainsKey(str))
                {
                    loggingVariables.Add(str);
                    name.Append(Regex.Replace(namesMap[str], signalNamePattern, "") + listSeparator);
                }
                else { notWantedOutput.Add(i); }
            }

            return name.ToString();
        }

        /// <summary>
        /// reads the hourly units line and writes it in a seperate line as new header
        /// </summary>
        /// <param name="entries">the split entries of the read hourly units line</param>
        /// <returns>the hourly header units line</returns>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string OperationsWithHourlyUnitLine(string[] entries, ref List<string> names, ref List<string> units, List<int> notToBeExported, ExportOptions exportOptions)
        {
            // The unit line is walked with the same column indexes as the name line, so the
            // indexes in notToBeExported line up with these entries.
            StringBuilder unit = new StringBuilder();
            for (int i = 0; i < entries.Length; i++)
            {
                string str = entries[i];

                // Every entry is added, kept or not, so later lookups can use the raw column
                // index.
                names.Add(str);

                string exportUnit = str;

                if (str.Contains(exportOptions.Ws))
                {
                    exportUnit = str.Replace(exportOptions.Ws, exportOptions.EnergyUnit);
                }

                // Each replacement starts from the raw entry rather than from exportUnit, so when
                // an entry matches both an energy and a temperature marker, only the temperature
                // replacement survives.
                if (str.Contains("C"))
                {
                    exportUnit = str.Replace(exportOptions.C, exportOptions.TemperatureUnit);
                }
                else if (str.Contains(exportOptions.K))
                {
                    exportUnit = str.Replace(exportOptions.K, exportOptions.TemperatureUnit);
                }

                if (notToBeExported.Contains(i)) { continue; }

                // The raw unit is stored, not exportUnit, and the yearly and monthly conversions
                // later match against this raw text.
                units.Add(str);
                unit.Append(exportUnit + exportOptions.ListSeparator);
            }

            return unit.ToString();
        }

        /// <summary>
        /// writes the line of the yearly values depending of the hourly names line
        /// </summary>
        /// <returns>the yearly values line</returns>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string OperationsWithYearlyValueLine(List<string> mapNames, List<string> mapUnits, double energyFactor, double temperatureOffset, string listSeparator, string nextLine)
        {
            // Writes one row: a localized year label, then one cell per mapped column in header
            // order.
            StringBuilder unit = new StringBuilder();

            Dictionary<string, double> yearlyValues = namesToYearlyValuesMap;

            unit.Append(Resources.RS_Jahr + listSeparator);
            foreach (string maps in mapNames)
            {
                // Info loggings have no yearly entry, so they get an empty cell; the separator is
                // still appended so the cells stay under their headers.
                if (yearlyValues.ContainsKey(maps))
                {
                    // Offset by one because the hour column takes unit slot 0 but is not in
                    // mapNames. When the hour column comes first, headers [Stunde, A, X, B] with A
                    // and B mapped give units [u0, uA, uB], so B at index 1 reads slot 2.
                    var mapUnit = mapUnits[mapNames.IndexOf(maps) + 1];
                    unit.Append(GetSiValue(yearlyValues[maps], maps, mapUnit, energyFactor, temperatureOffset));
                }

                unit.Append(listSeparator);
            }
            return unit.ToString();
        }

        /// <summary>
        /// writes the lines of the monthly values depending of the hourly names line
        /// </summary>
        /// <returns>the monthly values lines</returns>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string OperationsWithMonthlyValueLine(List<string> mapNames, List<string> mapUnits, double energyFactor, double temperatureOffset, string listSeparator, string nextLine)
        {
            StringBuilder unit = new StringBuilder();

            Dictionary<string, double[]> monthlyValue = namesToMonthlyValuesMap;

            string[] months = new string[] { Resources.RS_Jan, Resources.RS_Feb, Resources.RS_Mar, Resources.RS_Apr, Resources.RS_Mai, Resources.RS_Jun, Resources.RS_Jul, Resources.RS_Aug, Resources.RS_Sep, Resources.RS_Okt, Resources.RS_Nov, Resources.RS_Dez };

            // Produces twelve rows, each starting with a localized month label; every monthly
            // array must therefore hold at least twelve values.
            for (int l = 0; l < 12; l++)
            {
                unit.Append(months[l] + listSeparator);
                foreach (string map in mapNames)
                {
                    if (monthlyValue.ContainsKey(map))
                    {
                        // Uses the same one-slot offset for the hour column as the yearly row.
                        var mapUnit = mapUnits[mapNames.IndexOf(map) + 1];
                        unit.Append(GetSiValue(monthlyValue[map][l], map, mapUnit, energyFactor, temperatureOffset));
                    }

                    unit.Append(listSeparator);
                }
                unit.Append(nextLine);
            }

            return unit.ToString();
        }

        /// <summary>
        /// reads the hourly value line and writes it in a seperate line
        /// </summary>
        /// <param name="entries">the split entries of the read hourly value line</param>
        /// <returns>the hourly value line</returns>
        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string OperationsWithHourlyValueLine(string[] entries, List<string> listNames, List<string> listUnits, List<int> notToBeExported, double energyFactor, double temperatureOffset, string listSeparator)
        {
            StringBuilder value = new StringBuilder();

            for (int j = 0; j < entries.Length; j++)
            {
                // listNames and listUnits hold every column, so the raw index j addresses them
                // directly; dropped columns are simply skipped.
                if (notToBeExported.Contains(j)) { continue; }

                // The hour column also goes through GetSiValue, which turns it into a formatted
                // time when its name matches the time key.
                value.Append(TransformSIValueToShownValue(entries[j], listNames[j], listUnits[j], energyFactor, temperatureOffset));

                value.Append(listSeparator);
            }

            return value.ToString();
        }

        #endregion

        #region private Methods

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string TransformSIValueToShownValue(string entry, string name, string unit, double energyFactor, double temperatureOffset)
        {
            // An empty cell is exported as zero.
            string numberString = entry.Equals("") ? "0" : entry;

            // Input is parsed with the invariant culture, and text that is not a number throws a
            // FormatException.
            double num = double.Parse(numberString, System.Globalization.CultureInfo.InvariantCulture);

            return GetSiValue(num, name, unit, energyFactor, temperatureOffset);
        }

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string GetSiValue(double value, string name, string unit, double energyFactor, double temperatureOffset)
        {
            // When the column name matches the time key, the value counts seconds from a fixed
            // start instant, shifted back one hour. A value of 3600 maps to the start instant
            // itself, and 7200 to one hour later.
            if (name.Equals(HiddenStringsByCode.Get("KtLd")))
            {
                DateTime timeStartingPoint = new DateTime(2013, 1, 1, 0, 0, 0);
                DateTime time = timeStartingPoint.AddSeconds(value - 3600);

                string entry = string.Format(HiddenStringsByCode.Get("MtLx"), time);

                return entry;
            }
            else
            {
                // The energy check comes first, so a unit matching both markers only gets the
                // energy factor.
                if (unit.Contains(HiddenStringsByCode.Get("LN5tJ2")))
                {
                    return FormatValue(value * energyFactor);
                }
                else
                {
                    if (unit.Contains(HiddenStringsByCode.Get("MtJ2")))
                    {
                        // The temperature offset is subtracted, not added.
                        return FormatValue(value - temperatureOffset);
                    }
                    else
                    {
                        return FormatValue(value);
                    }
                }
            }
        }

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static string FormatValue(double value)
        {
            // Output uses the current culture's number format while input was parsed invariantly,
            // so decimal marks can differ between the source and the export.
            return value.ToString(HiddenStringsByCode.Get("fMt8"), System.Globalization.CultureInfo.CurrentCulture);
        }

        #endregion

        #region result mapping
        public static void RememberResultGroups(List<SimulationManagerResult> resGroups)
        {
            // A null argument is ignored, which leaves the previous results and maps in place.
            if (resGroups == null) { return; }

            results = resGroups;

            // The three maps are rebuilt together from the new results, so they always describe
            // the same groups.
            namesToLoggingVariablesMap = CreateMappingOfComponentAndLoggingNames();
            namesToMonthlyValuesMap = CreateMappingOfComponentAndMonthlySiValues();
            namesToYearlyValuesMap = CreateMappingOfComponentAndYearlySiValues();
        }

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static Dictionary<string, string> CreateMappingOfComponentAndLoggingNames()
        {
            Dictionary<string, string> tempDict = new Dictionary<string, string>();
            foreach (SimulationManagerResult group in results)
            {
                foreach (SimulationManagerLogging logging in group.Loggings)
                {
                    // The key is ComponentName, an underscore, then LoggingName. Only loggings
                    // flagged for export are added, and Dictionary.Add throws an ArgumentException
                    // on a duplicate key.
                    if (logging.ExportInCsv) { tempDict.Add(logging.ComponentName + "_" + logging.LoggingName, logging.SignalName); }
                }

                // Info loggings are keyed by LoggingName alone and are added regardless of the
                // export flag. They appear only in this map, not in the monthly or yearly maps.
                foreach (var infoLogging in group.InfoLoggings) { tempDict.Add(infoLogging.LoggingName, infoLogging.SignalName); }
            }

            return tempDict;
        }

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static Dictionary<string, double[]> CreateMappingOfComponentAndMonthlySiValues()
        {
            Dictionary<string, double[]> tempDict = new Dictionary<string, double[]>();
            foreach (SimulationManagerResult group in results)
            {
                foreach (SimulationManagerLogging logging in group.Loggings)
                {
                    // Every exported logging of a group gets the monthly values of the group's
                    // first direct result. First throws an InvalidOperationException when that
                    // list is empty.
                    if (logging.ExportInCsv) { tempDict.Add(logging.ComponentName + "_" + logging.LoggingName, group.DirectResultsList.First().Key.MonthlyValuesSI); }
                }
            }

            return tempDict;
        }

        [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static Dictionary<string, double> CreateMappingOfComponentAndYearlySiValues()
        {
            Dictionary<string, double> tempDict = new Dictionary<string, double>();
            foreach (SimulationManagerResult group in results)
            {
                foreach (SimulationManagerLogging logging in group.Loggings)
                {
                    // Follows the same rule as the monthly map: the group's first direct result
                    // supplies the yearly value for each of its exported loggings.
                    if (logging.ExportInCsv) { tempDict.Add(logging.ComponentName + "_" + logging.LoggingName, group.DirectResultsList.First().Key.YearlyValueSI); }
                }
            }

            return tempDict;
        }

        #endregion
    }
}
