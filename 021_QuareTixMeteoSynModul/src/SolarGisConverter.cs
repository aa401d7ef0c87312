using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public class SolarGisConverter : IClimaConverter
    {
        /// <summary>
        /// Fixed column positions in a semicolon-separated hourly line: G in column 2, T in 8, H in
        /// 9 and F in 12.
        /// </summary>
        private const int _fIdx = 12;
        private const int _gIdx = 2;
        private const int _hIdx = 9;
        private const int _tIdx = 8;
        private string[] _content;
        private LocationWithMonthlyValues _loc = new LocationWithMonthlyValues();

        public ClimateDataSet ClimateDataSet { get; private set; }
        public string ConvertMessage { get; private set; }
        public List<LocationWithMonthlyValues> ConvertedLocations { get; private set; }
        public List<ClimateDataRow> Hours { get; private set; }

        public bool ConvertFile(string file)
        {
            // Resetting _loc here keeps values from a previous file out of this one.
            _loc = new LocationWithMonthlyValues();
            _content = File.ReadAllLines(file, Encoding.UTF8);
            if (_content.Length > 58)
            {
                ReadNewFormat();
            }
            else
            {
                ConvertArrayToLocation();
            }
            return true;
        }

        public List<LocationWithMonthlyValues> ConvertString(string fileContent)
        {
            throw new System.NotImplementedException();
        }

        private void ConvertArrayToLocation()
        {
            _loc = new LocationWithMonthlyValues();
            ReadHeader(_content);
            ReadData(_content);
            ConvertedLocations = new List<LocationWithMonthlyValues> { _loc };
        }

        private ClimateDataRow GetClimateDataForHour(int i)
        {
            var cdRow = new ClimateDataRow();
            var values = _content[i + 52].Split(new[] { ';' });
            cdRow.G = Convert.ToDouble(values[_gIdx], CultureInfo.InvariantCulture);
            cdRow.T = Convert.ToDouble(values[_tIdx], CultureInfo.InvariantCulture);
            cdRow.H = Convert.ToDouble(values[_hIdx], CultureInfo.InvariantCulture);
            cdRow.F = Convert.ToDouble(values[_fIdx], CultureInfo.InvariantCulture);
            return cdRow;
        }

        private void ReadData(string[] content)
        {
            for (int i = 0; i < _fIdx; i++)
            {
                var values = content[44 + i].Split(new[] { ';' });
                _loc.G[i] = Convert.ToDouble(values[1].Trim(), CultureInfo.InvariantCulture) * 1000;
                _loc.T[i] = Convert.ToDouble(values[3].Trim(), CultureInfo.InvariantCulture);
            }
        }

        private void ReadHeader(string[] content)
        {
            _loc.location.Lat = Convert.ToDouble(content[5].Split(new[] { ' ' })[1].Trim(), CultureInfo.InvariantCulture);
            _loc.location.Lon = Convert.ToDouble(content[6].Split(new[] { ' ' })[1].Trim(), CultureInfo.InvariantCulture);
            _loc.location.Alt = Convert.ToDouble(content[7].Split(new[] { ' ' })[1].Trim(), CultureInfo.InvariantCulture);
            _loc.location.Name = content[4].Split(new[] { ' ' })[2].Trim().Trim(new[] { ',' });
            _loc.location.Country = content[4].Split(new[] { ' ' })[3].Trim().Trim(new[]
                                                                                        {
                                                                                           ','
                                                                                        });
        }

        /// <summary>
        /// Parses the same header lines as ReadHeader but also strips parentheses from the country,
        /// so "(XX)," becomes "XX".
        /// </summary>
        private void ReadNewFormat()
        {
            _loc.location.Lat = Convert.ToDouble(_content[5].Split(new[] { ' ' })[1].Trim(), CultureInfo.InvariantCulture);
            _loc.location.Lon = Convert.ToDouble(_content[6].Split(new[] { ' ' })[1].Trim(), CultureInfo.InvariantCulture);
            _loc.location.Alt = Convert.ToDouble(_content[7].Split(new[] { ' ' })[1].Trim(), CultureInfo.InvariantCulture);
            _loc.location.Name = _content[4].Split(new[] { ' ' })[2].Trim().Trim(new[] { ',' });
            _loc.location.Country = _content[4].Split(new[] { ' ' })[3].Trim().Trim(new[]
                                                                                        {
                                                                                           ','
                                                                                        }).Trim(new[] {'('}).Trim(new[] {')'});

            // The new entry shares the Location object held in _loc, so both refer to the same
            // instance.
            var locData = new LocationWithMonthlyValues();
            locData.location = _loc.location;
            Hours = new List<ClimateDataRow>();
            for (int i = 0; i < 8760; i++)
            {
                var cdRow = GetClimateDataForHour(i);
                Hours.Add(cdRow);
            }
            ConvertedLocations = new List<LocationWithMonthlyValues>();
            ConvertedLocations.Add(locData);
            ClimateDataSet = new ClimateDataSet {Location = _loc.location, Hours = Hours};
        }
    }
}
