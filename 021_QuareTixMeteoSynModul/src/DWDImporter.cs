/*
 * Turns a file of monthly measured values into hourly .wbv weather files. DwdConverter parses the
 * file into locations, and for each one the Meteonorm repository generates hourly values from the
 * monthly data. createWbv then writes the header and hours into a per-country folder under the
 * user meteo path. Convert reads each written header back to build a Location carrying the file's
 * path. _wbvContent is a single buffer that is overwritten for every location.
 */
using System.Collections.Generic;
using System.IO;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public class DWDImporter
    {
        private readonly IMeteonormRepository _meteonormRepository;
        private readonly WbvContent _wbvContent = new WbvContent();


        public DWDImporter(IMeteonormRepository meteonormRepository)
        {
            _meteonormRepository = meteonormRepository;
        }

        /// <summary>
        /// Adds 8760 hourly T and G values onto t and g, then divides only t by 8760. t ends as the
        /// annual mean and g as the annual sum; if every hour had T = 10, t = 87600 / 8760 = 10.
        /// Because the values are added onto the inputs, callers must pass zeros.
        /// </summary>
        public void CalcMeanTandG(MeteonormHours data, ref double t, ref double g)
        {
            for (var i = 0; i < 8760; i++)
            {
                t = t + data.T(i);
                g = g + data.G(i);
            }
            t = t/8760;
        }

        /// <summary>
        /// Returns the path of the last file written. It returns an empty string when conversion
        /// fails or yields no locations.
        /// </summary>
        public string Convert(string file)
        {
            var dwdConverter = new DwdConverter();
            if (dwdConverter.ConvertFile(file))
            {
                string path = string.Empty;
                foreach (LocationWithMonthlyValues loc in dwdConverter.ConvertedLocations)
                {
                    var result = _meteonormRepository.GetHourlyClimateDataForMeasuredData(loc);
                    path = createWbv(result, loc.location);
                    // The Location is rebuilt from the header just written, so its fields match
                    // the file.
                    var data = WbvHeaderReader.GetHeader(path);
                    var location = WbvLocationMapper.WbvToLocation(data);
                    location.FileName = path;
                    SaveLocationsToDatabase(new List<Location> {location});
                }
                return path;
            }
            return string.Empty;
        }

        public string GetDestinationPath()
        {
            var cfgObj = new ConfigObj();
            string destPath = ConfigurationHelper.GetMeteoUserPath(cfgObj.IniKey);
            return destPath;
        }

        public void MoveDataToWbvContent(MeteonormHours data)
        {
            // Rows 0 to 3 of the hourly array go to G, T, F and H in that order.
            for (var i = 0; i < WbvContent.HoursPerYear; i++)
            {
                _wbvContent.TimeSteps[i].G = data.hours.fd[0, i];
                _wbvContent.TimeSteps[i].T = data.hours.fd[1, i];
                _wbvContent.TimeSteps[i].F = data.hours.fd[2, i];
                _wbvContent.TimeSteps[i].H = data.hours.fd[3, i];
            }
        }

        public void SaveLocationsToDatabase(IList<Location> locations)
        {
        }

        public string createWbv(MeteonormHours data, Location loc)
        {
            double t = 0;
            double g = 0;
            // t and g start at 0 because CalcMeanTandG adds onto them.
            CalcMeanTandG(data, ref t, ref g);
            var header = WbvLocationMapper.LocationToWbvHeader(loc);
            // Gm receives the annual irradiation sum and Tm the mean temperature.
            header.Gm = g;
            header.Tm = t;
            // Must run before Write below, which writes the shared _wbvContent this call fills.
            MoveDataToWbvContent(data);

            // Files land in <user meteo path>\_userfiles\<country>, and each folder level is
            // created if missing.
            string destPath = Path.Combine(GetDestinationPath(), "_userfiles");
            if (!Directory.Exists(destPath))
                Directory.CreateDirectory(destPath);

            destPath = Path.Combine(destPath, loc.Country);
            if (!Directory.Exists(destPath))
                Directory.CreateDirectory(destPath);

            string fileName = FileHelper.GetLegalizedFileName(header.Name);
            // For example, PCode 12345, legalized name Berlin and years 2000 to 2005 give
            // 12345_Berlin_2000_2005.wbv.
            fileName = string.Format("{0}_{1}_{2}_{3}",loc.PCode , fileName, loc.GStart, loc.GEnd);
            fileName = Path.Combine(destPath, fileName + ".wbv");
            IWBVFileWriter writer = new WBVFileWriter();
            writer.Write(fileName, header, _wbvContent);
            return fileName;
        }
    }
}
