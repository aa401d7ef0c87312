using System;
using QuareTix.Common;

namespace QuareTix.MeteoSyn
{
    /// <summary>
    /// WBV-Datei -> Location / Location -> WBV-Datei
    /// </summary>
    public class WbvLocationMapper
    {
        /// <summary>
        /// Wandelt eine WBV-Datei in einen Location-Datensatz um
        /// </summary>
        /// <param name="wbvHeader">WBV-Kopf(der Rest der Datei ignoriert)</param>
        /// <returns>Location</returns>
        public static Location WbvToLocation(WbvHeader wbvHeader)
        {
            return new Location
                   {
                       Name = wbvHeader.Name,
                       PCode = wbvHeader.PCode,
                       Lat = wbvHeader.Lat,
                       Lon = wbvHeader.Lon*-1d, //muss verkehrt rum sein
                       Country = wbvHeader.Country,
                       Gm = wbvHeader.Gm,
                       Tm = wbvHeader.Tm, //Jahresmitteltemperatur
                       DSource = wbvHeader.DSource,
                       TZone = wbvHeader.TZone*-1d,
                       Alt = wbvHeader.Alt,
                       GStart = wbvHeader.ZeitraumVon.Year,
                       GEnd = wbvHeader.ZeitraumBis.Year,
                       State = wbvHeader.Bundesland
                   };
        }


        /// <summary>
        /// Wandelt eine Location in einen WBV-Datei-Kopf um
        /// </summary>
        /// <param name="loc">Ort</param>
        /// <returns>Wbv-Header</returns>
        public static WbvHeader LocationToWbvHeader(Location loc)
        {
            // Version 3 is always written, because it allows positive longitude and time zone
            // values.
            var result = new WbvHeader
                         {
                             Version = 3, //erzeugt nur noch version 3er files weil auch lon tz > 0 
                             Lat = loc.Lat,
                             Lon = loc.Lon*-1d, //muss verkehrt rum sein
                             Country = loc.Country,
                             Alt = loc.Alt,
                             PCode = loc.PCode,
                             Name = loc.Name,
                             DSource = loc.DSource,
                             Bundesland = loc.State,
                             Inhalt = "Meteorologische Daten",
                             Kennung = "Altdaten des Ortes",
                             NMin = 1,
                             TZone = loc.TZone*-1d,
                             Ztznint = Convert.ToInt32(loc.TZone*-1d),
                             NMax = 8760,
                             Tm = loc.Tm,
                             Gm = loc.Gm,
                         };
            //wenn GStart/GEnd ist 0?
            try
            {
                // A year of 0 or outside 1 to 9999 throws here.
                result.ZeitraumVon = new DateTime(loc.GStart, 1, 1);
                result.ZeitraumBis = new DateTime(loc.GEnd, 12, 31);
            }
            catch (Exception)
            {
                // Falls back to 30 Dec 1899, the OLE Automation zero date, for both the start and
                // the end.
                result.ZeitraumVon = new DateTime(1899, 12, 30);
                result.ZeitraumBis = new DateTime(1899, 12, 30);
            }
            return result;
        }
    }
}
