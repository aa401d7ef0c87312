/*
 * Looks up NEC design temperatures for a US site and writes them into a VerschaltungsGrenzen
 * object when its NecTemperatures flag is set. CalculateNecTemperatures checks the country and
 * copies the site's latitude and negated longitude into static fields. It then calls
 * CheckPositions and GetNecTemperatures, which both read those fields, so the copy must come
 * first. GetNecTemperatures reads the semicolon-separated table named by ConfigInfo.NecTable and
 * picks the nearest row. FindNecTemperatureFor supplies that row's highest temperature over the
 * given installation situations. Any failure clears the flag instead of propagating.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using QuareTix.Common;
using QuareTix.PV.Main.ProgramConfiguration;
using System.Windows.Forms;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Inverter
{
    public class NECTemperatures
    {
        #region Fields (2) 

        public double MinTemperatur;
        public double MaxTemperatur;

        #endregion Fields 

        #region Constructors (1) 

        /// <summary>
        /// These defaults are what GetNecTemperatures returns when no table row lies within 10
        /// degrees of the site.
        /// </summary>
        public NECTemperatures()
        {
            MinTemperatur = -10;
            MaxTemperatur = 70;
        }

        #endregion Constructors 
    }

    /// <summary>
    ///     Interface class for reading UL1741 standard maximum temperatures that are specified based on the lat/lon of a
    ///     location.
    /// </summary>
    public static class NECTemperaturesReader
    {
        #region static

        /// <summary>
        /// Shared static state: set by CalculateNecTemperatures and read by CheckPositions and
        /// GetNecTemperatures, so the helpers only see valid values after that method has assigned
        /// them.
        /// </summary>
        private static double mLatitude;
        private static double mLongitude;
        private static VerschaltungsGrenzen mGrenzen;


        #endregion

        #region methods

        /// <summary>
        /// Uses the model's current limits and installation situations, with no message boxes.
        /// </summary>
        public static void CalculateNecTemperatures()
        {
            CalculateNecTemperatures(ModelClass.Instance.InverterData.Verschaltungsgrenzen,
                                     ModelClass.Instance.PVModule.Modulfelder.Einbausituationen);
        }

        public static void CalculateNecTemperatures(VerschaltungsGrenzen localGrenzen, List<int> Einbausituationen)
        {
            CalculateNecTemperatures(localGrenzen,
                        Einbausituationen,false);
        }
        /// <summary>
        /// Does nothing while NecTemperatures is false. A non-US site or a failed lookup sets the
        /// flag to false, so later calls return at once until it is set again.
        /// </summary>
        public static void CalculateNecTemperatures(VerschaltungsGrenzen localGrenzen, List<int> Einbausituationen,bool withMessageBox)
        {
            mGrenzen = localGrenzen;
            if (!mGrenzen.NecTemperatures) return;
            if (ModelClass.Instance.ProjectData.AnlagenStandort.Country.Value != Resources.RS_ISOCodeUSA)
            {
                if (withMessageBox) MessageBox.Show(Resources.RS_NECNurFuerUSA);
                mGrenzen.NecTemperatures = false;
                return;
            }
            var geo = ModelClass.Instance.Meteo.GeometricData;
            mLatitude = geo.Breitengrad;
            // The sign of the longitude is flipped before it is compared with the table columns
            // and the ranges in CheckPositions.
            mLongitude = -geo.Laengengrad;

            try
            {
                // According to the UL1741 standard, the temperatures given in the table are valid only for
                // the following lat/lon ranges (within a tolerance of about 5 degrees).
                if (!CheckPositions()) throw new Exception();
                // The throw sends an out-of-range position into the same catch as file and parse
                // errors.
                NECTemperatures nec = GetNecTemperatures(Einbausituationen);

                // Set max limit.
                mGrenzen.TleerU.Value = nec.MinTemperatur;
                // TleerU receives the table minimum, TminMppU the table maximum, and TmaxMppU the
                // fixed value 15.
                mGrenzen.TminMppU.Value = nec.MaxTemperatur;
                mGrenzen.TmaxMppU.Value = 15;
            }
            catch (Exception)
            {
                // Catches every exception, including missing files, bad numbers and short rows,
                // and handles it by clearing the flag.
                if (withMessageBox) MessageBox.Show(string.Format(Resources.RS_NoNECTemperaturesForZIPCodeX, geo.Name));
                mGrenzen.NecTemperatures = false;
            }
        }

        /// <summary>
        /// Returns the most exposed NEC temperatures for a given array of module installation situations.
        /// </summary>
        /// <param name="einbausituationen">An array of module installation situations.</param>
        /// <param name="a">A data row.</param>
        /// <returns>The highest temperature of the given installation situations.</returns>
        private static double FindNecTemperatureFor(IEnumerable<int> einbausituationen, string[] a)
        {
            // Starting at 0 means an empty list yields 0, and an all-negative set of values is
            // also raised to 0.
            double result = 0;
            foreach (int sitIndex in einbausituationen)
            {
                // Situation 0 reads column 6 and situation 3 reads column 9. Situation 5 would
                // give 11, so it is capped to column 9.
                int idx = Math.Min(6 + sitIndex, 9);
                result = Math.Max(a[idx].ToDouble(), result);
            }

            return result;
        }

        private static NECTemperatures GetNecTemperatures(IEnumerable<int> einbausituationen)
        {
            var NecTemp = new NECTemperatures();
            
            var NecFileContent = File.ReadAllLines(ConfigInfo.NecTable).ToList();
            // The first line is treated as a header and dropped. An empty file makes RemoveAt
            // throw, and the caller's catch handles that.
            NecFileContent.RemoveAt(0);
            // Columns 2 and 3 hold latitude and longitude, and column 11 holds the minimum
            // temperature. The query is lazy, so parsing happens during the loop below.
            var CollectNECProfileInfo = NecFileContent.Select(row => new {line=row,values=row.Split(';')}).Select(a =>
             new
             {
                 Latitude=a.values[2].ToDouble(),
                 Longitude=a.values[3].ToDouble(),
                 TempMax = FindNecTemperatureFor(einbausituationen, a.values),
                 TempMin =a.values[11].ToDouble()
             }
                 );

            // Each axis is limited to under 10 degrees, so any accepted row has a distance below
            // 20. The first row inside the window therefore always wins initially.
            double mindist = 20;
            foreach (var a in CollectNECProfileInfo)
            {

                double latdist=Math.Abs(a.Latitude-mLatitude);
                double londist=Math.Abs(a.Longitude-mLongitude);

                if (latdist < 10 && londist < 10)
                {
                    mindist = Math.Min(latdist + londist, mindist);
                    // A row at the same distance as the current best replaces it, so among ties
                    // the later row wins. Example: site 42/97 and row 40/100 give 2 + 3 = 5.
                    if (mindist == latdist + londist)
                    {
                        NecTemp.MaxTemperatur = a.TempMax;
                        NecTemp.MinTemperatur = a.TempMin;
                    }
                }
                
            }
            return NecTemp;
        }

        private static bool CheckPositions()
        {
            // Check lat/lon pos. first (RoW)
            bool locRowLat = mLatitude >= 20 && mLatitude <= 50;
            bool locRowLon = mLatitude >= 15 && mLatitude <= 30;

            // Check lat/lon pos. in US
            bool locUsLat = mLatitude >= 50 && mLatitude <= 72;

            bool locBothLonRange = mLongitude <= -65 && mLongitude >= -150;
            bool locLonAfrica = mLongitude <= -150 && mLongitude >= -180;
            bool locLonSoAmerica = mLongitude <= -130 && mLongitude >= -170;

            // The first true latitude band picks the longitude range to check. A latitude outside
            // every band returns false. Example: latitude 40 with stored longitude -100 lies in
            // -150..-65 and passes.
            return locRowLat ? locBothLonRange :
                    locRowLon ? locLonAfrica :
                    locUsLat ? locLonSoAmerica
                    : false;
        }
        #endregion
    }
}
