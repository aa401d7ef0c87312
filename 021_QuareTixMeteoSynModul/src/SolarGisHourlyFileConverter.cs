using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using QuareTix.MeteoSynModul.Infrastructure;


namespace QuareTix.MeteoSynModul
{
    public class SolarGisHourlyFileConverter : ClimaConverter, IClimaConverter
    {
        private string[] _content;
        private Location _loc;


        public ClimateDataSet ClimateDataSet { get; private set; }

        /// <summary>
        /// This property hides the base Hours. Because the class lists IClimaConverter again, calls
        /// through the interface reach this property, which ConvertFile fills.
        /// </summary>
        public List<ClimateDataRow> Hours { get; private set; }

        public override bool ConvertFile(string file)
        {
            if (!Guard(file)) return false;

            // Clears the column indices so that values found in an earlier file do not carry over.
            ResetColumns();
            try
            {
                LocationWithMonthlyValues list = new LocationWithMonthlyValues();
                ConvertedLocations = new List<LocationWithMonthlyValues>();

                _content = File.ReadAllLines(file, Encoding.UTF8);

                //Prüfung auf CSV-Format mit 8760 Datensätzen
                if (_content.Length < 8763 & _content.Length > 8760)
                {
                    // Comma layout: the data row for hour i is read from line i + 2.
                    _separator = ',';
                    _offset = 0;
                    GetLocationFromCsvFormat();
                    DetectValueColumnsFromCsvFormat();
                }
                else
                {
                    _separator = ';';
                    // If the file has several "#Data:" lines, the last one found sets the offset.
                    DetectOffset();
                    DetectValueColumns();
                    ExtractLocation(_content);
                }

                Hours = new List<ClimateDataRow>();
                // The location is attached before the rows are parsed; the entry is added to the
                // list only after all 8760 rows are parsed.
                list.location = _loc;

                for (int i = 0; i < 8760; i++)
                {
                    try
                    {
                        var climdat = GetClimateDataForHour(i);
                        Hours.Add(climdat);
                    }
                    catch (Exception)
                    {
                        // If any hour fails, the method returns false without setting
                        // ConvertMessage, and Hours keeps the rows parsed so far.
                        ConvertedLocations = null;
                        ClimateDataSet = null;
                        return false;
                    }
                }

                ConvertedLocations.Add(list);
                ClimateDataSet = new ClimateDataSet
                    {Location = _loc, Hours = Hours};

                return true;
            }
            catch
            {
                // Any other exception, for example in the header lines, is reported as a format
                // error.
                ConvertMessage = Messages.FormatFehler;
                return false;
            }
        }

        public override List<LocationWithMonthlyValues> ConvertString(string content)
        {
            throw new NotSupportedException();
        }


        private void DetectOffset()
        {
            for (int i = 0; i < _content.Length; i++)
            {
                if (_content[i].StartsWith("#Data:"))
                {
                    _offset = i;
                }
            }
        }

        private void DetectValueColumns()
        {
            // Column names are matched ignoring case. No humidity column is looked for, so H stays
            // at -999 in this layout.
            List<string> linies = _content[_offset + 1].Split(';').ToList();
            for (int i = 0; i < linies.Count; i++)
            {
                if (linies[i].ToUpper().Equals("GHI")) _gIdx = i;
                if (linies[i].ToUpper().Equals("TEMP")) _tIdx = i;
                if (linies[i].ToUpper().Equals("WS")) _wIdx = i;
            }
        }

        private void DetectValueColumnsFromCsvFormat()
        {
            List<string> linies = _content[1].Split(_separator).ToList();
            // These header texts must match exactly; a missing column gives -1.
            _gIdx = linies.IndexOf("GHI (W/m^2)");
            _tIdx = linies.IndexOf("Dry-bulb (C)");
            _wIdx = linies.IndexOf("Wspd (m/s)");
            _hIdx = linies.IndexOf("RHum (%)");
        }

        private void ExtractLocation(IList<string> content)
        {
            _loc = new Location();
            _loc.TZone = GetTzoneCorrector();

            string name = content[4].Remove(0, "#Site name: ".Length);
            int i = name.LastIndexOf(',');
            _loc.Name = name;
            if (i > 0)
            {
                _loc.Name = name.Remove(i);
                // Text after the last comma becomes the country: "Graz, Austria" gives Name "Graz"
                // and Country "Austria".
                _loc.Country = name.Replace(_loc.Name, string.Empty).Trim(',').Trim();
            }

            string slat = content[5].Remove(0, "#Latitude: ".Length);
            string slon = content[6].Remove(0, "#Longitude: ".Length);
            // Only the part before the first '.' is used, so "312.5" gives an elevation of 312.
            string[] salt = content[7].Remove(0, "#Elevation: ".Length).Split('.');
            _loc.Lat = Convert.ToDouble(slat, CultureInfo.InvariantCulture);
            _loc.Lon = Convert.ToDouble(slon, CultureInfo.InvariantCulture);
            _loc.Alt = Convert.ToDouble(salt[0], CultureInfo.InvariantCulture);

            //ist das Jahr = Bezugsjahr
            for (int j = 0; j < 1000; j++)
            {
                // The first "#Summarization period: " line within the first 1000 lines gives the
                // start and end years. Both dates are parsed with the current culture, and a parse
                // error sets both years to 0.
                if (content[j].Contains("#Summarization period: "))
                {
                    string interval = content[j].Replace("#Summarization period: ", string.Empty);
                    string[] years = interval.Split('-');
                    try
                    {
                        _loc.GStart = Convert.ToDateTime(years[0].Trim()).Year;
                        _loc.GEnd = Convert.ToDateTime(years[1].Trim()).Year;
                    }
                    catch (Exception)
                    {
                        _loc.GStart = 0;
                        _loc.GEnd = 0;
                    }
                    break;
                }
            }
        }

        #region Private methods

        private ClimateDataRow GetClimateDataForHour(int i)
        {
            var climdat = new ClimateDataRow();
            // The data row for hour i follows the marker line and the column-name line.
            string[] linevalues = _content[i + _offset + 2].Split(_separator);
            climdat.G = Convert.ToDouble(linevalues[_gIdx], CultureInfo.InvariantCulture);
            // Negative irradiance is stored as 0.
            if (climdat.G < 0) climdat.G = 0;
            climdat.T = Convert.ToDouble(linevalues[_tIdx], CultureInfo.InvariantCulture);
            // Only an index above 0 counts as a found column; otherwise -999 is stored.
            if (_hIdx > 0)
                climdat.H = Convert.ToDouble(linevalues[_hIdx], CultureInfo.InvariantCulture);
            else
                climdat.H = -999;

            if (_wIdx > 0)
                climdat.F = Convert.ToDouble(linevalues[_wIdx], CultureInfo.InvariantCulture);
            else
                climdat.F = -999;
            return climdat;
        }

        private void GetLocationFromCsvFormat()
        {
            string[] split = _content[0].Split(_separator);
            _loc = new Location
            {
                Name = split[1],
                Lat = Convert.ToDouble(split[4], CultureInfo.InvariantCulture),
                Lon = Convert.ToDouble(split[5], CultureInfo.InvariantCulture),
                Alt = Convert.ToDouble(split[6], CultureInfo.InvariantCulture),
                GStart = Convert.ToDateTime(_content[2].Split(_separator)[0]).Year
            };
            _loc.GEnd = _loc.GStart;
            _loc.TZone = GetTzoneCorrector();
        }

        private double GetTzoneCorrector()
        {
            try
            {
                // Uses the first line anywhere in the file that contains "UTC"; for example
                // "UTC+1, ..." yields "+1", which is 1.
                string tzone = _content
                    .Where(tz => tz.Contains("UTC"))
                    .FirstOrDefault();
                int pos = tzone.IndexOf("UTC");
                string correction = tzone.Substring(pos + 3).Split(',')[0];
                // Parses the text after "UTC" up to a comma with the invariant culture; when no line
                // contains UTC, or parsing fails, the offset is 0.
                return Convert.ToDouble(correction, CultureInfo.InvariantCulture);
            }
            catch
            {
                return 0;
            }
        }

        private void ResetColumns()
        {
            // Only the column indices are reset here; ConvertFile's branches set the offset and
            // separator.
            _tIdx = -1;
            _gIdx = -1;
            _hIdx = -1;
            _wIdx = -1;
        }

        #endregion Private methods

        #region Fields

        /// <summary>
        /// A value of -1 means the column was not found.
        /// </summary>
        private int _gIdx = -1;
        private int _hIdx = -1;
        private int _offset = -1;
        private char _separator = ';';
        private int _tIdx = -1;
        private int _wIdx = -1;

        #endregion Fields
    }
}
