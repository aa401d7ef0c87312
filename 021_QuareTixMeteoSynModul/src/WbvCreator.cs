/*
 * Produces a .wbv weather file for a location. CreateWbv fetches hourly climate data from the
 * repository and fills unset location fields from it. It then computes the mean temperature and
 * summed irradiance for the header, copies the hourly values into the shared WbvContent and hands
 * both to the writer. The file lands in _userfiles/<country> under the configured wbv path, named
 * from postal code, place name and data years. WbvContent is overwritten on every call, so the
 * copy step must come right before writing.
 */
using System;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using QuareTix.Common;
using WbvContent = QuareTix.Common.WbvContent;

namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// stellt Wetterdaten bereit
    /// </summary>
    public class WbvCreator : IWbvCreator
    {
        private readonly ConfigObj _configObj;
        private readonly IMeteonormRepository _meteonormRepository;
        private readonly WbvContent _wbvContent;
        private readonly IWBVFileWriter _writer;
        private Meteonorm7 _meteonorm7;

        public WbvCreator(ConfigObj configObj, IMeteonormRepository meteonormRepository, WbvContent wbvContent, IWBVFileWriter writer)
        {
            _writer = writer;
            _wbvContent = wbvContent;
            _meteonormRepository = meteonormRepository;
            _configObj = configObj;
        }

        public static string AppendYearToFilename(Location loc, string filename)
        {
            // A start year after 1899 and below the end year gives both years, e.g.
            // name_1991_2010. Otherwise an end year after 1899 is added alone, e.g. GStart 0 and
            // GEnd 2005 give name_2005.
            if (loc.GEnd > loc.GStart & loc.GStart > 1899)
            {
                filename = string.Format("{0}_{1}_{2}", filename, loc.GStart, loc.GEnd);
            }
            else if (loc.GEnd > 1899)
            {
                filename = string.Format("{0}_{1}", filename, loc.GEnd);
            }
            return filename;
        }

        public static string NormalizeWbvFilename(Location loc)
        {
            // Order matters: the postal code goes in front and the years at the end, giving for
            // example 80331_name_1991_2010.
            var filenameNormalForm = FileHelper.GetNameNormalForm(loc.Name);
            filenameNormalForm = PrependPCodeToFilename(loc, filenameNormalForm);
            filenameNormalForm = AppendYearToFilename(loc, filenameNormalForm);
            return filenameNormalForm;
        }

        public static string PrependPCodeToFilename(Location loc, string filename)
        {
            if (!string.IsNullOrEmpty(loc.PCode))
            {
                return string.Format("{0}_{1}", loc.PCode, filename);
            }
            return filename;
        }

        public void CalcMeanTandG(MeteonormHours data, ref double t, ref double g)
        {
            // Covers 8760 hours, one non-leap year. Both sums add to the values passed in, so
            // callers start them at 0. Only t is divided into a mean; g stays the yearly sum.
            for (var i = 0; i < 8760; i++)
            {
                t = t + data.T(i);
                g = g + data.G(i);
            }

            t = t/8760.0;
        }

        public void CreateData(Location location)
        {
            _meteonormRepository.GetHourlyClimateData(location);
        }

        public void CreateData(LocationWithMonthlyValues location)
        {
            _meteonormRepository.GetHourlyClimateDataForMeasuredData(location);
        }

		/// <summary>
		/// Erzeugt eine ".wbv" Datei
		/// </summary>
		public string CreateWbv(Location loc)
		{
			// A time zone below -12 counts as unset and is computed by the repository.
			if (loc.TZone < -12.0) loc.TZone = _meteonormRepository.CalcTZone(loc);

            var data = _meteonormRepository.GetHourlyClimateData(loc);

			SetHeaderValues(loc, data);

			// Mittelwerte berechnen
			double t = 0;
			double g = 0;
			CalcMeanTandG(data, ref t, ref g);
			// A negative irradiance sum ends here with an empty string, and no file is written.
			if (g < 0.0)
			{
				return string.Empty;
			}

			var wbvHeader = WbvLocationMapper.LocationToWbvHeader(loc);
			wbvHeader.Gm = g;
			wbvHeader.Tm = t;
			// The means are stored on the location only when it has none yet, while the header
			// always gets the freshly computed ones.
			if (loc.Gm <= 0)
				loc.Gm = g;
			if (loc.Tm <= 0)
				loc.Tm = t;


			MoveDataToWbvContent(data);
			return WriteFile(loc, wbvHeader);
		}

        /// <summary>
        /// Erzeugt eine ".wbv" Datei
        /// </summary>
        public string CreateWbv(LocationWithMonthlyValues loc)
        {
            // Unlike the overload above, this one does not compute the time zone and leaves the
            // location's own Gm and Tm unchanged.
            var data = _meteonormRepository.GetHourlyClimateDataForMeasuredData(loc);

            SetHeaderValues(loc.location, data);

            // Mittelwerte berechnen
            double t = 0;
            double g = 0;
            CalcMeanTandG(data, ref t, ref g);
            if (g < 0.0)
            {
                return string.Empty;
            }

            var wbvHeader = WbvLocationMapper.LocationToWbvHeader(loc.location);
            wbvHeader.Gm = g;
            wbvHeader.Tm = t;

            MoveDataToWbvContent(data);
            var fileName = WriteFile(loc.location, wbvHeader);
            return fileName;
        }

        public void MoveDataToWbvContent(MeteonormHours data)
        {
            for (var i = 0; i < 8760; i++)
            {
                // Rows 0 to 3 of fd hold G, T, F and H for each hour; TimeSteps needs at least
                // 8760 entries.
                _wbvContent.TimeSteps[i].G = data.hours.fd[0, i];
                _wbvContent.TimeSteps[i].T = data.hours.fd[1, i];
                _wbvContent.TimeSteps[i].F = data.hours.fd[2, i];
                _wbvContent.TimeSteps[i].H = data.hours.fd[3, i];
            }
        }

        private static DirectorySecurity GetDirectorySecurity()
        {
            var directorySecurity = new DirectorySecurity();
            // WorldSid is Everyone. The rule lets all users modify and delete within the folder,
            // and subfolders and files inherit it. It takes effect only on folders that WriteFile
            // creates.
            var securityIdentifier = new SecurityIdentifier(WellKnownSidType.WorldSid, null);
            directorySecurity.AddAccessRule(new FileSystemAccessRule(securityIdentifier,
                FileSystemRights.Modify | FileSystemRights.DeleteSubdirectoriesAndFiles | FileSystemRights.Synchronize,
                InheritanceFlags.ContainerInherit | InheritanceFlags.ObjectInherit,
                PropagationFlags.None, AccessControlType.Allow));
            return directorySecurity;
        }

        private void SetHeaderValues(Location loc, MeteonormHours data)
        {
			// DataSource wird im Repository nur dann gesetzt, wenn eine importierte Station verwendet wird
			if (string.IsNullOrEmpty(loc.DSource))
			{
				// A location without a WMO id is treated as interpolated and gets the interpolated
				// source label.
				loc.DSource = string.IsNullOrEmpty(loc.WmoId) ? _meteonormRepository.DSourceInterpoliert : _meteonormRepository.DSource;
			}

			// A zone within 0.1 of zero is treated as unset, so a location truly at UTC also takes
			// the data's zone.
			if (Math.Abs(loc.TZone - 0.0) < 0.1)
			{
				loc.TZone = data.TZone;
			}

			
            if (loc.Alt < 1)
                loc.Alt = (double) data.Alt;

			// Start and end years before 1950 are replaced by the data's years, which later feed
			// the file name.
			if (loc.GStart < 1950)
			{
				loc.GStart = data.GStartYear;
			}

			if (loc.GEnd < 1950)
			{
				loc.GEnd = data.GEndYear;
			}
        }

        private string WriteFile(Location loc, WbvHeader wbvHeader)
        {
            DirectorySecurity directorySecurity = GetDirectorySecurity();
            // Both folder levels are created when missing, giving for example <wbv
            // path>\_userfiles\DE\80331_name_1991_2010.wbv.
            var path = Path.Combine(_configObj.GetWbvPath(), "_userfiles");
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path, directorySecurity);
            }

            path = Path.Combine(path, loc.Country);
            if (!Directory.Exists(path))
            {
                Directory.CreateDirectory(path, directorySecurity);
            }

            var normalizeWbvFilename = NormalizeWbvFilename(loc);
            var fileName = Path.Combine(path, normalizeWbvFilename + ".wbv");

            _writer.Write(fileName, wbvHeader, _wbvContent);

            return fileName;
        }
    }
}
