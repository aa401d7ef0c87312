using System;

namespace QuareTix.Common
{
    /// <summary>The location header of a WBV climate file (see <see cref="WbvFormat"/>).</summary>
    public interface IWbvHeader
    {
    }

    /// <summary>
    /// Header of a WBV climate file: the location and the summary of its hourly values. Longitude
    /// and time zone are stored with the opposite sign (east negative), as the callers map them.
    /// </summary>
    public class WbvHeader : IWbvHeader
    {
        public WbvHeader()
        {
            Version = WbvFormat.CurrentVersion;
            NMin = 1;
            NMax = WbvContent.HoursPerYear;
            ZeitraumVon = WbvFormat.NoDate;
            ZeitraumBis = WbvFormat.NoDate;
        }

        /// <summary>Format version; 3 allows positive longitude and time-zone values.</summary>
        public int Version { get; set; }

        public string Name { get; set; }

        /// <summary>Postal code.</summary>
        public string PCode { get; set; }

        /// <summary>Country as ISO 3166 three-letter code; null when the file names none.</summary>
        public string Country { get; set; }

        /// <summary>State or province.</summary>
        public string Bundesland { get; set; }

        /// <summary>Source of the data, e.g. "DWD" or "Meteonorm 7".</summary>
        public string DSource { get; set; }

        /// <summary>Description of the content.</summary>
        public string Inhalt { get; set; }

        /// <summary>Identifier of the creator.</summary>
        public string Kennung { get; set; }

        /// <summary>Latitude in degrees, north positive.</summary>
        public double Lat { get; set; }

        /// <summary>Longitude in degrees, stored negated (east negative).</summary>
        public double Lon { get; set; }

        /// <summary>Altitude in metres.</summary>
        public double Alt { get; set; }

        /// <summary>Time zone in hours, stored negated.</summary>
        public double TZone { get; set; }

        /// <summary>Time zone as whole hours.</summary>
        public int Ztznint { get; set; }

        /// <summary>Mean air temperature of the year in °C.</summary>
        public double Tm { get; set; }

        /// <summary>Yearly sum of the global radiation in Wh/m².</summary>
        public double Gm { get; set; }

        /// <summary>First hour held by the file (1-based).</summary>
        public int NMin { get; set; }

        /// <summary>Last hour held by the file (8760 for a full year).</summary>
        public int NMax { get; set; }

        /// <summary>Kind of radiation generator the simulation uses for this file (0 = measured hourly values).</summary>
        public int Strahlungsgenerator { get; set; }

        /// <summary>First day of the measuring period.</summary>
        public DateTime ZeitraumVon { get; set; }

        /// <summary>Last day of the measuring period.</summary>
        public DateTime ZeitraumBis { get; set; }
    }
}
