/*
 * Converts between a WbvHeader and a Location in both directions. Longitude and time zone change
 * sign on each crossing, so a longitude of 13.4 is stored in the header as -13.4 and read back as
 * 13.4. GStart becomes the first day of that year and GEnd the last day of its year, and reading a
 * header back keeps only the years.
 */
using System;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public class WbvLocationMapper
    {
        public static Location WbvToLocation(WbvHeader wbvHeader)
        {
            var location = new Location();
            location.Name = wbvHeader.Name;
            location.PCode = wbvHeader.PCode;
            location.Lat = wbvHeader.Lat;
            location.Lon = wbvHeader.Lon*-1;
            location.Country = wbvHeader.Country;
            location.Gm = wbvHeader.Gm;
            location.Tm = wbvHeader.Tm;
            location.DSource = wbvHeader.DSource;
            location.TZone = wbvHeader.TZone*-1;
            location.Alt = wbvHeader.Alt;
            location.GStart = wbvHeader.ZeitraumVon.Year;
            location.GEnd = wbvHeader.ZeitraumBis.Year;
            location.State = wbvHeader.Bundesland;
            try
            {
                if (wbvHeader.Equals("extra"))
                    location.WmoId = "extra";
            }
            catch (Exception)
            {
            }
            return location;
        }

        public static WbvHeader LocationToWbvHeader(Location loc)
        {
            var wbvHeader = new WbvHeader();
            // Fixed header values: version 3, content T;G;WGS, and hours 1 to 8760.
            wbvHeader.Version = 3;
            wbvHeader.Lat = loc.Lat;
            wbvHeader.Lon = loc.Lon*-1;
            wbvHeader.Country = loc.Country;
            wbvHeader.Alt = loc.Alt;
            wbvHeader.PCode = loc.PCode;
            wbvHeader.Name = loc.Name;
            wbvHeader.DSource = loc.DSource;
            wbvHeader.Bundesland = loc.State;
            wbvHeader.Inhalt = "T;G;WGS";
            wbvHeader.Kennung = "Musterbüro";
            wbvHeader.NMin = 1;
            double tzone = loc.TZone*-1;
            wbvHeader.TZone = tzone;
            // The integer zone rounds half to even; a TZone of -5.5 gives tzone 5.5 and Ztznint 6.
            wbvHeader.Ztznint = Convert.ToInt32(tzone);
            wbvHeader.NMax = 8760;
            wbvHeader.Tm = loc.Tm;
            wbvHeader.Gm = loc.Gm;

            try
            {
                // A year outside the range DateTime accepts, such as 0, throws here; both dates
                // then take the fixed fallback below.
                wbvHeader.ZeitraumVon = new DateTime(loc.GStart, 1, 1);
                wbvHeader.ZeitraumBis = new DateTime(loc.GEnd, 12, 31);
            }
            catch (Exception)
            {
                wbvHeader.ZeitraumVon = new DateTime(1899, 12, 30);
                wbvHeader.ZeitraumBis = new DateTime(1899, 12, 30);
            }
            return wbvHeader;
        }
    }
}
