/*
 * Turns a flat list of cells into one LocationWithMonthlyValues per station block. Parsing starts
 * at the first cell equal to "Jan" and reads every field at a fixed offset from it; each later
 * block is read 39 cells further on. The content constructor and ConvertList share ConvertContent,
 * but only ConvertList sets ConvertedLocations and the failure message. ConvertFile and
 * ConvertString always throw NotSupportedException.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using QuareTix.MeteoSynModul.Infrastructure;


namespace QuareTix.MeteoSynModul
{
    public class BezugsJahrFormat : IClimaConverter
    {
        #region Constants

        /// <summary>
        /// Offsets are counted from the "Jan" cell, and Next is the step between blocks. For
        /// example, the name of block 2 is at marker + 16 + 2 * 39 = marker + 94.
        /// </summary>
        private const int Bezugsjahr = -2;
        private const int Coordinates = 30;
        private const string Doublepattern = @"(\d){1,3},(\d){0,5}";
        private const int GStart = 17;
        private const string Marker = "Jan";
        private const int Name = 16;
        private const int Next = 39;

        #endregion //Constants

        public List<LocationWithMonthlyValues> DataSets;
        private List<string> _content;
        private int _count;
        private int _start;

        public BezugsJahrFormat()
        {
        }

        public BezugsJahrFormat(List<string> content)
        {
            // Parses at once, but only into DataSets; ConvertedLocations stays null with this
            // constructor.
            _content = content;
            _start = _content.IndexOf(Marker);
            if (_start > 0)
            {
                // The number of blocks is the number of cells equal to "Jan". Their actual
                // positions are not used, because blocks are always read 39 cells apart.
                _count = content.FindAll(FindBase).Count;
                DataSets = new List<LocationWithMonthlyValues>();
                ConvertContent();
            }
        }

        #region IClimaConverter Members

        public string ConvertMessage { get; private set; }

        public List<LocationWithMonthlyValues> ConvertedLocations { get; private set; }

        public List<ClimateDataRow> Hours { get; private set; }

        #endregion IClimaConverter Members

        public static bool FindBase(string cell)
        {
            return cell == Marker;
        }

        public bool ConvertFile(string file)
        {
            throw new NotSupportedException();
        }

        public bool ConvertList(List<string> content)
        {
            _content = content;
            _start = _content.IndexOf(Marker);
            // If "Jan" is missing, IndexOf gives -1; a marker at index 0 is rejected as well. In
            // both cases the method reports a format error.
            if (_start <= 0)
            {
                ConvertMessage = Messages.FormatFehler;
                return false;
            }
            _count = content.FindAll(FindBase).Count;
            DataSets = new List<LocationWithMonthlyValues>();
            ConvertContent();
            ConvertedLocations = DataSets;
            return true;
        }

        public List<LocationWithMonthlyValues> ConvertString(string content)
        {
            throw new NotSupportedException();
        }

        public double GetCoordinate(string input)
        {
            // Takes the first match of one to three digits, a comma and up to five digits. It is
            // parsed with de-DE so the comma is the decimal point: "52,517 N" gives 52.517.
            var pattern = new Regex(Doublepattern);

            Match m = pattern.Match(input);
            return Convert.ToDouble(m.Value, CultureInfo.GetCultureInfo("de-DE"));
        }

        private void ConvertContent()
        {
            for (int i = 0; i < _count; i++)
            {
                var set = new LocationWithMonthlyValues();
                // The name cell is split at ':'. The part before it is the name; the part after
                // it, minus its first four characters, becomes PCode.
                string[] split = _content[_start + Name + i * Next].Trim().Split(':');
                set.location.Name = split[0].Trim();
                set.location.PCode = split[1].Remove(0, 4).Trim();

                // The reference-year cell lies two cells before the marker. It is split at 'm', or
                // at a space if there is no 'm', and the second piece is read as "YYYY" or
                // "YYYY-YYYY".
                string[] gstart = _content[_start + Bezugsjahr + i * Next].Trim().Split('m');
                if (gstart.Length < 2)
                    gstart = _content[_start + Bezugsjahr + i * Next].Trim().Split(' ');
                string[] sgstart = gstart[1].Trim().Split('-');
                set.location.GStart = Convert.ToInt16(sgstart[0]);
                // A single year such as "2010" gives GStart = GEnd = 2010.
                set.location.GEnd = sgstart.Length == 2 ? Convert.ToInt16(sgstart[1]) : set.location.GStart;

                int k;
                for (k = 0; k < 12; k++)
                {
                    // The twelve monthly values sit in cells marker+17 to marker+28 and use a
                    // point as decimal separator.
                    set.G[k] = Convert.ToDouble(_content[_start + GStart + k + i * Next], CultureInfo.InvariantCulture);
                }

                // The coordinate cell holds latitude before the '/' and longitude after it.
                string[] coordinates = _content[_start + Coordinates + i * Next].Trim().Split('/');
                set.location.Lat = GetCoordinate(coordinates[0]);
                set.location.Lon = GetCoordinate(coordinates[1]);

                // Source, time zone and country are fixed values rather than read from the
                // content.
                set.location.DSource = "DWD";
                set.location.TZone = 1;
                set.location.Country = "DEU";

                DataSets.Add(set);
            }
        }
    }
}
