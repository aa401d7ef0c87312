/*
 * Parses a TRY text file into one location and its hourly rows. ExtractLocation scans the first 20
 * lines for the lines labelled Station, Bezugszeitraum and Lage. GetClimateData reads 8760
 * space-aligned lines after the *** marker line. ConvertFile publishes the location in
 * ConvertedLocations and both together in ClimateDataSet. Parse errors are rethrown to the caller
 * instead of giving false.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace QuareTix.MeteoSynModul
{
    public class TryFileConverter : ClimaConverter, IClimaConverter
    {
        private string[] _content;
        private Location _loc;

        public ClimateDataSet ClimateDataSet { get; private set; }
        public string ConvertMessage { get; private set; }
        public List<LocationWithMonthlyValues> ConvertedLocations { get; private set; }
        public List<ClimateDataRow> Hours { get; private set; }

        public override bool ConvertFile(string file)
        {
            if (!Guard(file))
            {
                return false;
            }
            try
            {
                ConvertedLocations = new List<LocationWithMonthlyValues>();
                _content = File.ReadAllLines(file, Encoding.UTF8);
                _loc = ExtractLocation(_content);
                var locData = new LocationWithMonthlyValues();
                locData.location = _loc;
                var hours = GetClimateData();
                ConvertedLocations.Add(locData);
                ClimateDataSet = new ClimateDataSet
                                     {
                                         Location = _loc,
                                         Hours = hours
                                     };
            }
            catch (Exception)
            {
                throw;
            }
            return true;
        }

        public override List<LocationWithMonthlyValues> ConvertString(string content)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// A file with fewer than 20 lines makes content[i] throw. The station name ends at the
        /// first double space. Bezugszeitraum is read as start-end with spaces removed, so "1991 -
        /// 2005" gives GStart 1991 and GEnd 2005. In the Lage line, latitude is the text before the
        /// first '&lt;' and longitude the text after the first '.' up to the next '&lt;'. Altitude
        /// is the first word after the second '.', parsed as a whole number.
        /// </summary>
        private Location ExtractLocation(string[] content)
        {
            var tryLoc = new Location();
            for (int i = 0; i < 20; i++)
            {
                if (content[i].Contains("Station: "))
                {
                    tryLoc.Name = content[i].Replace("Station: ", string.Empty).Replace("  ", "#").Split(new[] {'#'})[0]
                        .Trim();
                }
                if (content[i].Contains("Bezugszeitraum : "))
                {
                    string[] baseTimeRange = content[i].Replace("Bezugszeitraum : ", string.Empty).Replace(" ", string.Empty)
                        .Split(new[] {'-'});
                    tryLoc.GStart = Convert.ToInt16(baseTimeRange[0]);
                    tryLoc.GEnd = Convert.ToInt16(baseTimeRange[1]);
                }
                if (content[i].Contains("Lage: "))
                {
                    string loc = content[i].Replace("Lage: ", string.Empty).Replace("Meter über NN", string.Empty);
                    string lat = loc.Split(new[] {'<'})[0].Replace(Convert.ToChar(65533).ToString(),
                                                                    string.Empty).Replace("'", string.Empty).Trim();
                    string lon = loc.Split(new[] {'.'})[1].Split(new[] {'<'})[0].Trim().Replace(
                        Convert.ToChar(65533).ToString(),
                        string.Empty).Replace("'", string.Empty).Trim();
                    string alt = loc.Split(new[] {'.'})[2].Trim().Split(new[] {' '})[0];
                    tryLoc.Alt = Convert.ToInt16(alt);
                    tryLoc.Lon = GeoHelper.StringToCoordinates(lon);
                    tryLoc.Lat = GeoHelper.StringToCoordinates(lat);
                }
            }
            return tryLoc;
        }

        private List<ClimateDataRow> GetClimateData()
        {
            // The first hour is the line right after the first *** line, so a marker at index 30
            // means the hours start at 31. Without a marker the index passes the end of the file
            // and reading throws.
            int idxFirstHour = _content.TakeWhile(c => !c.Equals("***")).Count() + 1;
            Hours = new List<ClimateDataRow>();
            for (int i = 0; i < 8760; i++)
            {
                var cdRow = GetClimateDataForHour(i + idxFirstHour);
                Hours.Add(cdRow);
            }
            return Hours;
        }

        /// <summary>
        /// Each run of one to eight spaces becomes one ';', so a run of ten spaces gives an empty
        /// field. T is field 9 and G is the sum of fields 14 and 15; F and H are not set here.
        /// </summary>
        private ClimateDataRow GetClimateDataForHour(int hour)
        {
            var cdRow = new ClimateDataRow();
            var regEx = new Regex(" {1,8}");
            string[] values = regEx.Replace(_content[hour], ";").Split(new[] {';'});
            cdRow.T = Convert.ToDouble(values[9], CultureInfo.InvariantCulture);
            cdRow.G = Convert.ToDouble(values[14], CultureInfo.InvariantCulture) + Convert.ToDouble(values[15], CultureInfo.InvariantCulture);
            return cdRow;
        }
    }
}
