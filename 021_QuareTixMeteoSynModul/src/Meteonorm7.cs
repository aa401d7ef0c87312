/*
 * Produces hourly climate values for a location through the mnd_70 generator call
 * get_meteo_gardazo_h, which reads from the data folder checked in the constructor. Calculate
 * copies the location into the _lat, _lon, _alt, _timezone and _wmoId fields and passes them with
 * the monthly import array _impdata. In that array, -999 marks a value not supplied.
 * GetHourlyClimateDataForMeasuredData fills monthly irradiation and temperature into the array
 * before calling Calculate. Calculate clears _importDataInitialized after every run, so a later
 * call without fresh data first resets the array to all -999. As a result, GetHourlyClimateData
 * always runs the generator with an array holding only -999.
 */
using System;
using System.IO;
using log4net;
using mnd_70;

namespace QuareTix.MeteoSynModul
{
    public class Meteonorm7 : IMeteonormRepository
    {
        private const IrradiationUnit DefaultIrradiationUnit = IrradiationUnit.Wh_m2;
        private const TemperatureUnit DefaultTemperatureUnit = TemperatureUnit.Celsius;
        private readonly IrradiationConverter _irradiationConverter;
        private readonly string _mndPath;
        private readonly TemperatureConverter _temperatureConverter;
        private float _alt;
        /// <summary>
        /// Monthly import array fd[row, month] of 11 rows by 12 months. Row 0 is irradiation in
        /// Wh/m² and row 1 temperature in °C; SetImportData also fills rows 2 and 3 from F and H.
        /// </summary>
        private mnd_class1.impdata _impdata;
        /// <summary>
        /// True while _impdata holds prepared data for the next Calculate. Calculate clears it
        /// after each run.
        /// </summary>
        private bool _importDataInitialized;
        private float _lat;
        private float _lon;
        private float _timezone;
        private string _wmoId;

        public Meteonorm7(string mndPath, IrradiationConverter irradiationConverter, TemperatureConverter temperatureConverter)
        {
            // Null converters are replaced by default instances.
            if (irradiationConverter == null)
                irradiationConverter = new IrradiationConverter();
            if (temperatureConverter == null)
                temperatureConverter = new TemperatureConverter();

            // An empty path throws FileNotFoundException. So does a folder without wvdata.rdm,
            // checked below.
            if (string.IsNullOrEmpty(mndPath))
            {
                throw new FileNotFoundException("mndPath not set");
            }
            // Normalises to exactly one trailing directory separator before use, e.g. C:\mnd\\ becomes
            // C:\mnd\ (the generator appends its file names to it).
            mndPath = mndPath.TrimEnd('\\', '/') + Path.DirectorySeparatorChar;
            if (!File.Exists(Path.Combine(mndPath, "wvdata.rdm")))
            {
                throw new FileNotFoundException(mndPath + "not correct");
            }
            _mndPath = mndPath;
            _irradiationConverter = irradiationConverter;
            _temperatureConverter = temperatureConverter;
            _importDataInitialized = false;
        }

        public string DSource
        {
            get
            {
                return "Meteonorm 7";
            }
        }

        public string DSourceInterpoliert
        {
            get
            {
                return "Meteonorm 7(i)";
            }
        }

        /// <summary>
        /// Time zone of the location from the generator's timezone.rdm grid (one record of 361 floats per degree of
        /// latitude, indexed by longitude, stored negated); more than 3 h away from Fix(lon/15 + 0.5) that estimate
        /// counts; 0 when the grid cannot be read.
        /// </summary>
        public double CalcTZone(Location location)
        {
            try
            {
                // Record 1 is latitude -90, and Min caps the pole at record 180. Lat 52.5 gives
                // Floor 52 + 91 = record 143.
                var row = (int)Math.Min(180, Math.Floor(location.Lat) + 91);
                // Column 1 is longitude -180. Lon 13.4 gives 13 + 181 = 194, and Lon 180 gives
                // 361, which wraps to 1.
                var col = (int)Math.Floor(location.Lon) + 181;
                if (col < 1) col += 360;
                if (col > 360) col -= 360;
                Array timeBelt = new float[361];
                int file = Microsoft.VisualBasic.FileSystem.FreeFile();
                Microsoft.VisualBasic.FileSystem.FileOpen(file, Path.Combine(_mndPath, "timezone.rdm"), Microsoft.VisualBasic.OpenMode.Random,
                    Microsoft.VisualBasic.OpenAccess.Read, Microsoft.VisualBasic.OpenShare.Default, 1440);
                try
                {
                    // Reads the latitude's record into timeBelt. The finally block releases the
                    // file number even if the read throws.
                    Microsoft.VisualBasic.FileSystem.FileGet(file, ref timeBelt, row);
                }
                finally
                {
                    Microsoft.VisualBasic.FileSystem.FileClose(file);
                }
                double tzone = -((float[])timeBelt)[col];
                // For Lon 13.4, Truncate(0.893 + 0.5) = 1. A grid value of -1, negated to 1, lies
                // within 3 h of that, so the grid value 1 is returned.
                double estimate = Math.Truncate(location.Lon / 15d + 0.5);
                return Math.Abs(tzone - estimate) > 3 ? estimate : tzone;
            }
            catch (Exception ex)
            {
                Log.Warn("timezone.rdm", ex);
                // Any failure, including a missing timezone.rdm, is logged at Warn and yields 0.
                return 0;
            }
        }

        public MeteonormHours InitializeMeteonormHours()
        {
            return new MeteonormHours();
        }

        public mnd_class1.f8763_4s Calculate(Location location)
        {
            if (_impdata.Equals(null))
                InitializeImportData();


            SetLocationValues(location);
            if (!_importDataInitialized)
                InitializeImportData();

            // Cleared so that the next Calculate starts from a reset array unless new import data
            // is supplied first.
            _importDataInitialized = false;
            // With GStart at 0 the years default to 2000 to 2005; GEnd is used only when GStart is
            // set. Both years are cast to short.
            mnd_class1.f8763_4s result = mnd_module1.get_meteo_gardazo_h(_wmoId, "stat", _lat, _lon, _alt, _timezone, 0, (short)(location.GStart != 0 ? location.GStart : 2000), (short)(location.GStart != 0 ? location.GEnd : 2005), _impdata, _mndPath, 1);
            return result;
        }

        /// <summary>
        /// Ruft von meteonorm7 die stündlichen Daten für den übergebenen Ort ab.
        /// </summary>
        /// <returns></returns>
        public MeteonormHours GetHourlyClimateData(Location location)
        {
            // A location with a WMO id and a start year is replaced by a new Location carrying
            // only the id and years. Its coordinates therefore reach SetLocationValues as 0, and
            // its altitude and time zone as -999. In the other cases WmoId is cleared, and the
            // original id is put back on the caller's object afterwards.
            string wmo = location.WmoId;
            if (string.IsNullOrEmpty(location.WmoId) || location.WmoId.Equals("extra"))
            {
                location.WmoId = null;    
            }
            else if (location.GStart == 0)
                location.WmoId = null;
            else
            {
                var l1 = new Location()
                             {
                                 WmoId = location.WmoId,
                                 GStart = location.GStart,
                                 GEnd = location.GEnd,
                             };
                location = l1;
            }

            Log.Info(string.Format("wmo: {0} name: {1} lat:{2} lon:{3} alt:{4} timezone:{5}", location.WmoId, location.Name, location.Lat, location.Lon, location.Alt, location.TZone));

            var hours = new MeteonormHours();
            mnd_class1.f8763_4s result = Calculate(location);
            hours.SetMn7Hours(result);
            location.WmoId = wmo;
            return hours;
        }

        public MeteonormHours GetHourlyClimateDataForMeasuredData(LocationWithMonthlyValues loc)
        {
            // loc.G and loc.T must each hold at least 12 monthly values.
            var hours = new MeteonormHours();

            // Starts from an all -999 array, so rows other than irradiation and temperature stay
            // marked as not supplied.
            _impdata = GetFillImport();
            for (int j = 0; j < 12; j++)
            {
                _impdata.fd[0, j] = (float) _irradiationConverter.Convert(loc.G[j], loc.IrradiationUnit, IrradiationUnit.Wh_m2); //monthly value Wh/m²
                _impdata.fd[1, j] = (float) _temperatureConverter.Convert(loc.T[j], loc.TemperatureUnit, TemperatureUnit.Celsius);             //monthly mean temperature degree Celsius
            }
            // Set to true so that Calculate keeps this array instead of resetting it.
            _importDataInitialized = true;
            mnd_class1.f8763_4s result = Calculate(loc.location);
            hours.SetMn7Hours(result);
            return hours;
        }

        /// <summary>
        /// Does the same as InitializeImportData but returns a fresh array and leaves _impdata and
        /// the flag untouched.
        /// </summary>
        private static mnd_class1.impdata GetFillImport()
        {
            mnd_class1.impdata import;
            import = new mnd_class1.impdata();
            import.Initialize();
            for (int j = 0; j <= 10; j++)
            {
                for (int i = 0; i <= 11; i++)
                {
                    import.fd[j, i] = -999;
                }
            }
            return import;
        }

        private void InitializeImportData()
        {
            _impdata = new mnd_class1.impdata();
            _impdata.Initialize();
            for (int j = 0; j < 11; j++)
            {
                for (int i = 0; i < 12; i++)
                {
                    _impdata.fd[j, i] = -999;
                }
            }
            _importDataInitialized = true;
        }

        /// <summary>
        /// Resets the array and then fills rows 0 to 3. Only G and T are unit-converted; F and H
        /// are copied as given.
        /// </summary>
        private void SetImportData(LocationWithMonthlyValues loc)
        {
            InitializeImportData();

            for (int j = 0; j < 12; j++)
            {
                _impdata.fd[0, j] = (float) _irradiationConverter.Convert(loc.G[j], loc.IrradiationUnit, IrradiationUnit.Wh_m2);                                                          //monthly values (for Def.Units and units see next items
                _impdata.fd[1, j] = (float) _temperatureConverter.Convert(loc.T[j], loc.TemperatureUnit, TemperatureUnit.Celsius);                                                         //monthly mean temperature degree Celsius
                _impdata.fd[2, j] = (float) loc.F[j];       //If F,H given: monthly mean wind speed
                _impdata.fd[3, j] = (float) loc.H[j];       //If F,H given: monthly mean relative humidity
            }
        }

        private void SetLocationValues(Location location)
        {
            _lat = (float) location.Lat; // if not set(=0) site latitude is taken from Meteonorm's own database, and interpolated if site's place name is not found
            _lon = (float) location.Lon; // should be filled like Lat, but always WGS! spelling with longitude, but South are negative
            // An altitude of 0 or below is passed as -999.
            _alt = location.Alt > 0 ? (float) location.Alt : -999;     //should be filled , only if no altitude in meteonorms database for the given place and no DEM present
            // An empty WmoId is passed as null.
            _wmoId = !string.IsNullOrEmpty(location.WmoId) ? location.WmoId : null;
            // A time zone of 0, or of -13 and below, is passed as -999; TZone 1 is passed as 1.
            _timezone = location.TZone > -13 & location.TZone != 0 ? (float) location.TZone : -999f;
        }

        private static readonly ILog Log = LogManager.GetLogger(typeof (Meteonorm7));
    }
}
