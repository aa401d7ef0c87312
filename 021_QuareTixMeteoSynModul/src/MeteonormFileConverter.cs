using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using QuareTix.MeteoSynModul.Infrastructure;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class MeteonormFileConverter : ClimaConverter, IClimaConverter
    {
        private string[] _content;
        private int _fIdx;
        private int _gIdx;
        private int _hIdx;
        private Location _loc;
        private int _tIdx;

        public static ILog Log = LogManager.GetLogger(typeof (MeteonormFileConverter));

        public ClimateDataSet ClimateDataSet { get; private set; }
        public List<ClimateDataRow> Hours { get; private set; }

        public override bool ConvertFile(string file)
        {
            if (!Guard(file))
            {
                Log.Debug("file missing");
                return false;
            }
            try
            {
                // ConvertedLocations is reset before parsing, so a failed run leaves it empty
                // rather than holding the previous file's location.
                ConvertedLocations = new List<LocationWithMonthlyValues>();
                _content = File.ReadAllLines(file, Encoding.UTF8);
                Log.Debug("lines read");
                _loc = ExtractLocation(_content);
                Log.Debug("location extracted");
                GetColumnIndexes();
                Hours = new List<ClimateDataRow>();
                var locData = new LocationWithMonthlyValues();
                locData.location = _loc;
                Log.Debug("convert to climatedatarow");
                for (int idx = 0; idx < 8760; idx++)
                {
                    var cdRow = GetClimateDataForHour(idx);
                    Hours.Add(cdRow);
                }

                Log.Debug("convert end ");
                ConvertedLocations.Add(locData);
                ClimateDataSet = new ClimateDataSet
                                     {
                                         Location = _loc,
                                         Hours = Hours
                                     };
                return true;
            }
            catch (Exception e)
            {
                Log.Debug(Messages.FormatFehler);
                Log.Debug(e);
                ConvertMessage = Messages.FormatFehler;
                return false;
            }
        }

        public override List<LocationWithMonthlyValues> ConvertString(string content)
        {
            throw new NotImplementedException();
        }

        private static Location ExtractLocation(IList<string> content)
        {
            var loc = new Location();
            loc.Name = content[0].Trim(new[] { '\"' });
            var coords = content[1].Split(new[] {','});
            loc.Lat = GeoHelper.GradToDouble(coords[0]);
            loc.Lon = GeoHelper.GradToDouble(coords[1])*-1;
            loc.Alt = Convert.ToDouble(coords[2], CultureInfo.InvariantCulture);
            loc.TZone = Convert.ToDouble(coords[3], CultureInfo.InvariantCulture)*-1;
            return loc;
        }

        private ClimateDataRow GetClimateDataForHour(int i)
        {
            var cdRow = new ClimateDataRow();
            try
            {
                var values = _content[i + 4].Split(new[] {'\t'});
                cdRow.G = Convert.ToDouble(values[_gIdx], CultureInfo.InvariantCulture);
                cdRow.T = Convert.ToDouble(values[_tIdx], CultureInfo.InvariantCulture);
                cdRow.H = Convert.ToDouble(values[_hIdx], CultureInfo.InvariantCulture);
                cdRow.F = Convert.ToDouble(values[_fIdx], CultureInfo.InvariantCulture);
            }
            catch (Exception ex)
            {
                Log.Debug(i + "-->" + ex.Message);
                throw;
            }
            return cdRow;
        }

        /// <summary>
        /// IndexOf gives -1 for a missing column name. The later values[-1] then throws, and
        /// ConvertFile reports a format error.
        /// </summary>
        private void GetColumnIndexes()
        {
            var colNames = new List<string>(_content[3].Split(new[] {'\t'}));
            _tIdx = colNames.IndexOf("Ta");
            _gIdx = colNames.IndexOf("Gh");
            _fIdx = colNames.IndexOf("FF");
            _hIdx = colNames.IndexOf("RH");
        }
    }
}
