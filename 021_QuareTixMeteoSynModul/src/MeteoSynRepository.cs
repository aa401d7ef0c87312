/*
 * Supplies hourly climate data by calling mnd_module1.get_meteo_h with either a location, a WMO
 * station number with a year range, or twelve monthly measured values. The path of an mnd_data
 * folder beside this assembly is passed along with each of these. That path is resolved once in
 * the constructor, which throws if the folder is missing. It is reused by the get_meteo_h calls
 * and by CalcTZone, which reads a time-zone table from the same folder.
 */
using System;
using System.IO;
using System.Reflection;
using System.Resources;
using Materials;
using NHibernate.Criterion;
using Rhino.Commons;
using log4net;
using mnd_pvsol;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace QuareTix.MeteoSynModul
{
    public class MeteoSynRepository : IMeteoSynRepository
    {
        private static readonly ILog Log = LogManager.GetLogger(typeof (MeteoSynRepository));

        private const IrradiationUnit DefaultIrradiationUnit = IrradiationUnit.Wh_m2;

        private const TemperatureUnit DefaultTemperatureUnit = TemperatureUnit.Celsius;

        /// <summary>
        /// Holds the folder path, ending in a backslash, set once from GetMndData.
        /// </summary>
        private readonly string mndData;
        /// <summary>
        /// Gives the record length in bytes used when opening timezone.rdm in random mode; one
        /// record is read per latitude.
        /// </summary>
        private const Int32 BufferSize = 1440;

        public MeteoSynRepository()
        {
            mndData = GetMndData();
            if (!Directory.Exists(mndData))
            {
                Log.Info("mnd_data missing");
                // Construction fails when the folder is absent, so no method runs without it.
                throw new FileNotFoundException();
            }
        }

        public MeteonormHours InitializeMeteonormHours()
        {
            return new MeteonormHours();
        }

        public MeteonormHours GetHourlyClimateData(ILocation location)
        {
            Log.Info(string.Format("wmo: {0} name: {1} lat:{2} lon:{3} alt:{4} timezone:{5}", location.WmoId,
                location.Name, location.Lat, location.Lon, location.Alt, location.TZone));

            // Both sides of | are evaluated. Without a station number, or with GStart 0, WmoId is
            // set to null on the caller's object, and get_meteo_h receives the given position,
            // altitude and time zone.
            if (string.IsNullOrEmpty(location.WmoId)|(location.GStart==0))
            {
                location.WmoId = null;
            }
            else
            {
                // With a station number, the location is replaced by one holding WmoId, GStart and
                // GEnd, so the position, altitude and time zone passed on are those of a new
                // Location.
                var loc = new Location {WmoId = location.WmoId, GStart = location.GStart, GEnd = location.GEnd};
                location = loc;
            }
            

            var mh = InitializeMeteonormHours();
            try
            {
                // If get_meteo_h throws, the error is only logged and mh is still returned as
                // InitializeMeteonormHours created it.
                mh.hours = mnd_module1.get_meteo_h(location.WmoId, "", (float) location.Lat,
                                                   (float) location.Lon, (float) location.Alt, (float) location.TZone,
                                                   (short) 0, (short) location.GStart, (short) location.GEnd,
                                                   mh.import, mndData);
            }
            catch (Exception e)
            {
                Log.Error("meteodll" + e);
                
            }
            Log.Info(string.Format("Gm: {0} Tm: {1}", mh.GMean, mh.TMean));
            return mh;
        }

        /// <summary>
        /// Looks up the time zone in timezone.rdm: the record number comes from the latitude, the
        /// array index from the longitude, and the stored value is negated. Example: Lat 47.3, Lon
        /// 8.5 gives record Int(47.3)+90+1 = 138 and index Int(8.5)+180+1 = 189. When the table
        /// value differs by more than 3 from Fix(Lon/15 + 0.5), which is 1 here, that fallback is
        /// used instead. A read failure gives 0.
        /// </summary>
        public double CalcTZone(ILocation location)
        {
            double TZone = 0;
            var timeBelt = new float[361];
            try
            {
                short filenummer = (short) FileSystem.FreeFile();
                FileSystem.FileOpen(filenummer, Path.Combine(mndData, "timezone.rdm"), OpenMode.Random,
                                    OpenAccess.Read, OpenShare.Default, BufferSize);
                var Breitengrad = (short) System.Math.Round(Conversion.Int(location.Lat) + 90d + 1);
                var Laengengrad = (short) System.Math.Round(Conversion.Int(location.Lon) + 180d + 1);
                // Longitudes wrap into 1..360, so Lon 180 gives 361 and becomes 1; latitude 90
                // would give record 181 and is capped at 180.
                if (Laengengrad < 1) Laengengrad = (short) (Laengengrad + 360);
                if (Laengengrad > 360) Laengengrad = (short) (Laengengrad - 360);
                if (Breitengrad > 180) Breitengrad = 180;
                // FileGet takes an Array by reference, so the float array goes through markArr and
                // is cast back after the read.
                var markArr = timeBelt as Array;
                FileSystem.FileGet((int) filenummer, ref markArr, Breitengrad);
                timeBelt = (float[]) (markArr);
                FileSystem.FileClose(filenummer);
                TZone = -timeBelt[Laengengrad];
                
                if (Math.Abs(TZone - Conversion.Fix(location.Lon / 15d + 0.5)) > 3)
                    TZone = (float)Conversion.Fix(location.Lon / 15d + 0.5);
                
            }
            catch (Exception ex)
            {
                // Any error yields 0; the VB error state is set and cleared at once so it does not
                // linger.
                TZone = 0;
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            return TZone;
        }

        /// <summary>
        /// Only the station number and year range come from the caller. Latitude, longitude and
        /// altitude are passed as -999 and the time zone as -13. Errors from get_meteo_h are not
        /// caught here.
        /// </summary>
        public MeteonormHours GetHourlyClimateDataForWmo(string wmo, short start, short end)
        {
            var mh = new MeteonormHours();
            mh.hours = mnd_module1.get_meteo_h(wmo, "", -999.0f, -999.0f, -999.0f, -13f, 0, start, end, mh.import,
                                               mndData);
            return mh;
        }

        public MeteonormHours GetHourlyClimateDataForMeasuredData(ILocation loc, IMeasuredData data)
        {
            var mh = new MeteonormHours();
            throw new NotImplementedException();
        }

        /// <summary>
        /// Writes the monthly irradiation values, converted to Wh/m2, into row 0 of mh.import.fd
        /// and the temperatures, converted to Celsius, into row 1. It then calls get_meteo_h with
        /// that import, no station number or name, years 0 and 0, and the location's position,
        /// altitude and time zone.
        /// </summary>
        public MeteonormHours GetHourlyClimateDataForMeasuredData(LocationWithMonthlyValues loc)
        {
            var mh = new MeteonormHours();

            var irradiationConverter = new IrradiationConverter();

            var temperatureConverter = new TemperatureConverter();


            // loc.G and loc.T must each hold at least 12 entries; i is the column 0..11 in both
            // rows.
            for (int i = 0; i < 12; i++)
            {
                mh.import.fd[0, i] = (float) irradiationConverter.Convert(loc.G[i], loc.IrradiationUnit,
                                                                          IrradiationUnit.Wh_m2);
                mh.import.fd[1, i] = (float) temperatureConverter.Convert(loc.T[i], loc.TemperatureUnit,
                                                                          TemperatureUnit.Celsius);
            }
            mh.hours = mnd_module1.get_meteo_h(null, null, (float) loc.location.Lat,
                                               (float) loc.location.Lon, (float) loc.location.Alt,
                                               (float) loc.location.TZone, 0, 0, 0, mh.import, mndData);

            return mh;
        }

        public string GetMndData()
        {
            // The folder sits next to the assembly file. The backslash is appended after
            // Path.Combine, so the returned string always ends in a separator.
            string path = Path.GetDirectoryName(Assembly.GetAssembly(typeof (MeteoSynRepository)).Location);
            string mndData = Path.Combine(path, "mnd_data") + "\\";
            return mndData;
        }
    }
}
