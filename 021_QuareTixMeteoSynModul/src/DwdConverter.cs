/*
 * Turns a DWD climate export in XML into LocationWithMonthlyValues records with monthly
 * irradiation in G. The XML is loaded into a DataSet, and column 1 of every row of the Data table
 * is flattened into one list of strings; positions in that list, relative to the Januar, Februar
 * and Deutscher Wetterdienst markers, locate the header, height and monthly values. Exports
 * without a Januar marker go to BezugsJahrFormat instead. The marker positions live in fields that
 * each conversion overwrites. ConvertFile reports failure through ConvertMessage and a false
 * result, while ConvertString lets exceptions through.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Xml;

namespace QuareTix.MeteoSynModul
{
    public class DwdConverter : ClimaConverter, IClimaConverter
    {
        private const string DeutscherWetterdienst = "Deutscher Wetterdienst";
        private const string Februar = "Februar";
        private const string Januar = "Januar";
        private int _datasetcount;
        private int _dwdRow;
        private int _februarRow;
        private int _januarRow;

        private static XmlReaderSettings CreateSafeSettings()
        {
            // DTDs are skipped and no resolver is set, so the reader fetches no external entities
            // or documents.
            return new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null };
        }

        public override bool ConvertFile(string file)
        {
            if (!Guard(file)) return false;
            var set = new DataSet();
            try
            {
                using (XmlReader reader = XmlReader.Create(file, CreateSafeSettings()))
                {
                    set.ReadXml(reader);
                }
            }
            catch (XmlException)
            {
                // Malformed XML sets the format error message and ends the conversion before any
                // parsing into locations.
                ConvertMessage = Infrastructure.Messages.FormatFehler;
                return false;
            }
            try
            {
                ConvertedLocations = ConvertToListofLocations(set);
            }
            catch (Exception)
            {
                // Any parsing error, such as a missing marker row or a non-numeric value, leaves
                // an empty list, so the method returns false.
                ConvertMessage = Infrastructure.Messages.FormatFehler;
                ConvertedLocations = new List<LocationWithMonthlyValues>();
            }
            return ConvertedLocations.Count > 0;
        }

        public override List<LocationWithMonthlyValues> ConvertString(string content)
        {
            var stringReader = new StringReader(content);
            var set = new DataSet();
            using (XmlReader reader = XmlReader.Create(stringReader, CreateSafeSettings()))
            {
                set.ReadXml(reader);
            }
            return ConvertToListofLocations(set);
        }

        private List<LocationWithMonthlyValues> ConvertToListofLocations(DataSet dataSet)
        {
            DataTable table = dataSet.Tables["Data"];
            var stringList = new List<string>();
            for (int i = 0; i < table.Rows.Count; i++)
            {
                DataRow row = table.Rows[i];
                stringList.Add(row.ItemArray[1].ToString());
            }
            _januarRow = stringList.IndexOf(Januar);
            if (_januarRow == -1)
            {
                var bezugsJahr = new BezugsJahrFormat();
                if (bezugsJahr.ConvertList(stringList))
                {
                    return bezugsJahr.DataSets;
                }
                ConvertMessage = Infrastructure.Messages.FormatFehler;
                return new List<LocationWithMonthlyValues>();
            }
            _februarRow = stringList.IndexOf(Februar);
            _dwdRow = stringList.IndexOf(DeutscherWetterdienst);
            // Each month label is followed by one value per station, so the gap between Januar and
            // Februar gives the station count; e.g. Januar at 20 and Februar at 24 give 3. Without
            // Februar the count is negative, the loop does not run and an empty list returns with
            // an empty message.
            _datasetcount = _februarRow - _januarRow - 1;
            var locationWithMonthlyValues = new List<LocationWithMonthlyValues>();
            for (var k = 0; k < _datasetcount; k++)
            {
                var location = new Location();
                location.DSource = "DWD";
                location.Country = "DEU";
                location.TZone = 1;
                // The header four rows after the marker is split at the first colon: the left part
                // is the name, the third space-separated token of the right part is the postal
                // code, and the text after "(" holds the coordinates.
                string part1 = stringList[_dwdRow + 4];
                string[] strings = part1.Split(':');
                location.Name = strings[0].Trim();
                location.PCode = strings[1].Split(' ')[2];
                // Left-pads the code with zeros to five characters, e.g. "1234" becomes "01234".
                while (location.PCode.Length < 5)
                {
                    location.PCode = string.Format("0{0}", location.PCode);
                }
                string[] coords = strings[1].Split('(');
                // Matches numbers with a decimal comma, e.g. "52,45", which then parses as 52.45;
                // the first match is latitude, the second longitude.
                var koordRegExp = new Regex(@"(\d{1,3},\d{0,5})");
                MatchCollection matches = koordRegExp.Matches(coords[1].Trim(')'));
                location.Lat = Convert.ToDouble(matches[0].ToString().Replace(',', '.'), CultureInfo.InvariantCulture);
                location.Lon = Convert.ToDouble(matches[1].ToString().Replace(',', '.'), CultureInfo.InvariantCulture);
                var value = new LocationWithMonthlyValues();
                // Height rows start eight rows after the marker, one per station. Text longer than
                // five characters is read as a range split at "-", e.g. "100 - 200" gives 100 and
                // 200; shorter text such as "250" sets both ends. Int16 parsing throws above
                // 32767.
                string h = stringList[_dwdRow + 8 + k].Trim();
                if (h.Length > 5)
                {
                    string[] strings1 = h.Split('-');
                    location.GStart = Convert.ToInt16(strings1[0].Trim());
                    location.GEnd = Convert.ToInt16(strings1[1].Trim());
                }
                else
                {
                    location.GStart = Convert.ToInt16(h.Trim());
                    location.GEnd = Convert.ToInt16(h.Trim());
                }

                value.location = location;
                locationWithMonthlyValues.Add(value);
                for (var l = 0; l < 12; l++)
                {
                    // Month l of station k: with 3 stations and Januar at 20, January of station 0
                    // is at 21 and February of station 0 at 20 + 1 + 4 = 25, just after the
                    // Februar label at 24.
                    int index = _januarRow + 1 + (l*(_datasetcount + 1)) + k;
                    // Quotes are removed and the decimal comma replaced before invariant parsing,
                    // so a quoted 12,5 becomes 12.5.
                    string value1 = stringList[index].Replace("\"", string.Empty).Replace(',', '.').Trim();
                    value.G[l] = Convert.ToDouble(value1, CultureInfo.InvariantCulture);
                }
            }
            ConvertMessage = string.Empty;
            return locationWithMonthlyValues;
        }
    }
}
