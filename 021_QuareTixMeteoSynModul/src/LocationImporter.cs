/*
 * Turns a converted climate location into a stored WBV location. CompleteLocation fills in country
 * and time zone from geo web services. CreateWBV writes the hourly rows and header means to a WBV
 * file in the temp folder and records its path in Wbv. ImportLocation copies a file into the meteo
 * user folder and saves the location through the WBV location model. The import managers call
 * these in order: CompleteLocation, CreateWBV, FileIsInMeteoFolder, LocationIsInDatabase,
 * ImportLocation. CallMeteonorm fetches hourly data that the Hours property reads, so it has to
 * run before Hours is used.
 */
using System;
using System.Collections.Generic;
using System.IO;
using QuareTix.Common;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class LocationImporter : ILocationImporter
    {
        private readonly IGeoWebServices _geoservice;
        private readonly IMeteonormRepository _meteonormRepository;
        private readonly WbvLocationModel _wbvLocationModel;
        private MeteonormData _meteonormData;

        public LocationImporter(WbvLocationModel wbvLocationModel, IMeteonormRepository meteonormRepository, IGeoWebServices geoservice)
        {
            _wbvLocationModel = wbvLocationModel;
            _meteonormRepository = meteonormRepository;
            _geoservice = geoservice;
        }

        /// <summary>
        /// Builds a new list on every get from the four rows of the stored Meteonorm matrix, over
        /// 8760 hour columns: row 0 gives G, 1 gives T, 2 gives F and 3 gives H. CallMeteonorm must
        /// have run first, otherwise _meteonormData is null and the getter throws.
        /// </summary>
        public List<ClimateDataRow> Hours
        {
            get
            {
                var result = new List<ClimateDataRow>();
                for (int i = 0; i < 8760; i++)
                {
                    var row = new ClimateDataRow();
                    row.G = _meteonormData.hours.fd[0, i];
                    row.T = _meteonormData.hours.fd[1, i];
                    row.F = _meteonormData.hours.fd[2, i];
                    row.H = _meteonormData.hours.fd[3, i];
                    result.Add(row);
                }
                return result;
            }
        }

        public string Wbv { get; private set; }

        /// <summary>
        /// With GStart 1991 and GEnd 2005 the result is name_1991_2005. If GStart is 0 or not below
        /// GEnd and GEnd is 2005, the result is name_2005. If GEnd is 0 or below, the name is
        /// unchanged.
        /// </summary>
        public static string AppendYearToFilename(Location loc, string filename)
        {
            if (loc.GEnd > loc.GStart & loc.GStart > 0)
            {
                filename = string.Format("{0}_{1}_{2}", filename, loc.GStart, loc.GEnd);
            }
            else if (loc.GEnd > 0)
            {
                filename = string.Format("{0}_{1}", filename, loc.GEnd);
            }
            return filename;
        }

        /// <summary>
        /// Adds the yearly T and G values onto whatever t and g already hold, so callers pass
        /// zeros. Only t is divided by HoursPerYear. g stays the yearly sum, and CreateWBV stores
        /// it as Gm as it is.
        /// </summary>
        public static void CalcMeanTandG(WbvContent data, ref double t, ref double g)
        {
            for (int i = 0; i < WbvContent.HoursPerYear; i++)
            {
                t = t + data.TimeSteps[i].T;
                g = g + data.TimeSteps[i].G;
            }
            t = t / WbvContent.HoursPerYear;
        }

        /// <summary>
        /// Applies the steps in a fixed order: normal form of the name, then the PCode prefix, then
        /// the year suffix. For example, PCode P, normal name N and the years 1991 to 2005 give
        /// P_N_1991_2005.
        /// </summary>
        public static string NormalizeWbvFilename(Location loc)
        {
            string filename = FileHelper.GetNameNormalForm(loc.Name);
            filename = PrependPCodeToFilename(loc, filename);
            filename = AppendYearToFilename(loc, filename);
            return filename;
        }

        public static string PrependPCodeToFilename(Location loc, string filename)
        {
            if (!string.IsNullOrEmpty(loc.PCode))
            {
                return string.Format("{0}_{1}", loc.PCode, filename);
            }
            return filename;
        }

        /// <summary>
        /// Stores the fetched data for the Hours property and treats any ErrorCode of zero or below
        /// as success.
        /// </summary>
        public bool CallMeteonorm(LocationWithMonthlyValues loc)
        {
            _meteonormData = _meteonormRepository.GetHourlyClimateDataForMeasuredData(loc);
            return _meteonormData.ErrorCode <= 0;
        }

        /// <summary>
        /// Sets Country and TZone on the passed location object. Country comes from the subdivision
        /// lookup, or from a nearby-place lookup when that gives a null country, and is converted
        /// from a two-letter to a three-letter code. Any exception is logged together with the
        /// service's last error message and turns into false. Fields that were already set stay in
        /// place.
        /// </summary>
        public bool CompleteLocation(ref Location loc)
        {
            try
            {
                var cs = _geoservice.GetCountrySubDivision(loc);
                string iso2 = cs.Country;
                if (iso2 == null)
                {
                    var near = _geoservice.FindNearBy(loc);
                    if (!string.IsNullOrEmpty(near.Country))
                    {
                        iso2 = near.Country;
                    }
                }
                loc.Country = GeoHelper.Iso2ToIso3(iso2);
                loc.TZone = _geoservice.GetTimeZone(loc);
                return true;
            }
            catch (Exception ex)
            {
                Log.Debug("CompleteLocation failed", ex);
                Log.Debug(_geoservice.LastErrorMessage);
                return false;
            }
        }

        /// <summary>
        /// File.Copy does not overwrite, so an existing destination raises an exception, which
        /// ImportLocation catches.
        /// </summary>
        public string CopyFile(string file)
        {
            string dest = GetDestinationFilename(file);
            File.Copy(file, dest);
            return dest;
        }

        /// <summary>
        /// hours must hold at least HoursPerYear rows, otherwise indexing throws. The header and
        /// hourly data go to a file in the system temp folder, named by NormalizeWbvFilename. Its
        /// path is kept in Wbv for the later folder check and import. The result is true when the
        /// file exists after writing.
        /// </summary>
        public bool CreateWBV(ref Location loc, List<ClimateDataRow> hours)
        {
            IWBVFileWriter writer = new WBVFileWriter();
            var wbvContent = new WbvContent();
            int i;
            for (i = 0; i < WbvContent.HoursPerYear; i++)
            {
                wbvContent.TimeSteps[i].G = hours[i].G;
                wbvContent.TimeSteps[i].T = hours[i].T;
                wbvContent.TimeSteps[i].F = hours[i].F;
                wbvContent.TimeSteps[i].H = hours[i].H;
            }

            var wbvHeader = WbvLocationMapper.LocationToWbvHeader(loc);
            double t = 0d;
            double g = 0d;
            CalcMeanTandG(wbvContent, ref t, ref g);
            wbvHeader.Gm = g;
            wbvHeader.Tm = t;

            // Fill location with mean values
            loc.Gm = g;
            loc.Tm = t;

            var wbvFilename = NormalizeWbvFilename(loc) + ".wbv";
            Wbv = Path.Combine(Path.GetTempPath(), wbvFilename);
            writer.Write(Wbv, wbvHeader, wbvContent);
            return File.Exists(Wbv);
        }

        /// <summary>
        /// Checks the same target that CopyFile would use, so true means copying this file would
        /// fail.
        /// </summary>
        public bool FileIsInMeteoFolder(string file)
        {
            var dest = GetDestinationFilename(file);
            return File.Exists(dest);
        }

        /// <summary>
        /// Reads the meteo user path from a new ConfigObj on each call and lets the location model
        /// map the file name into that path.
        /// </summary>
        public string GetDestinationFilename(string file)
        {
            var cfg = new ConfigObj();
            var destpath = ConfigurationHelper.GetMeteoUserPath(cfg.IniKey);
            var dest = _wbvLocationModel.GetDestinationFileName(file, destpath);
            return dest;
        }

        /// <summary>
        /// Any failure in copying or saving is logged and gives false; a copy done before a
        /// failing save is removed from the folder again.
        /// </summary>
        public bool ImportLocation(string file, Location location)
        {
            string dest = null;
            try
            {
                dest = CopyFile(file);
                // The saved location points at the copy in the meteo folder, not at the source
                // file.
                location.FileName = dest;
                SaveLocationToDatabase(location);
                return true;
            }
            catch (Exception ex)
            {
                Log.Debug("ImportLocation failed", ex);
                if (dest != null && File.Exists(dest))
                {
                    File.Delete(dest);
                }
                return false;
            }
        }

        public bool LocationIsInDatabase(Location loc)
        {
            return false;
        }

        /// <summary>
        /// Passes the location to the model's batch save as a one-item list.
        /// </summary>
        public void SaveLocationToDatabase(Location location)
        {
            IList<Location> loclist = new List<Location>();
            loclist.Add(location);
            _wbvLocationModel.SaveLocationsToDatabase(loclist);
        }

        public static ILog Log = LogManager.GetLogger(typeof (LocationImporter));
    }
}
