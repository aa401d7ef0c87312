/*
 * Holds the constants and shared helpers of the WBV text format that both WBVFileWriter and the
 * readers use. HeaderFields turns a header into ordered key/value pairs for writing. ReadHeader
 * and SetField do the reverse: they consume the tag line and the header lines and leave the reader
 * at the first hourly line. Both directions use invariant culture and the same key names, so field
 * values round-trip, except that an empty string comes back as null and dates keep only the day.
 * On reading, an unknown key is ignored and a missing key keeps the WbvHeader default.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;

namespace QuareTix.Common
{
    /// <summary>
    /// The WBV climate-file format: UTF-8 text, numbers in invariant culture.
    /// <code>
    /// WBV 3                      first line: tag and format version
    /// Name=Bern                  header, one Key=Value line per WbvHeader property
    /// ...                        (empty value = not given; dates as yyyy-MM-dd)
    /// DATA G;T;F;H               start of the hourly values
    /// 0;-2.5;1.2;80              one line per hour NMin..NMax: G;T;F;H
    /// </code>
    /// </summary>
    public static class WbvFormat
    {
        /// <summary>
        /// WbvHeader's constructor puts this into every new header, so files written from fresh
        /// headers carry version 3.
        /// </summary>
        public const int CurrentVersion = 3;

        internal const string Tag = "WBV";
        /// <summary>
        /// ReadHeader compares lines to this exactly; a line with other spacing or case is taken as
        /// a header line and throws for lacking '='.
        /// </summary>
        internal const string DataLine = "DATA G;T;F;H";
        internal const string DateFormat = "yyyy-MM-dd";
        internal const char Separator = ';';

        /// <summary>Date of a period that is not given (the OLE Automation zero date).</summary>
        public static readonly DateTime NoDate = new DateTime(1899, 12, 30);

        internal static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        /// <summary>
        /// false means no byte-order mark is written; the readers open files with byte-order-mark
        /// detection on, so files that have one are still read.
        /// </summary>
        internal static readonly Encoding FileEncoding = new UTF8Encoding(false);

        /// <summary>
        /// The writer emits the fields in this fixed order, but ReadHeader accepts them in any
        /// order since SetField matches on the key alone.
        /// </summary>
        internal static IEnumerable<KeyValuePair<string, string>> HeaderFields(WbvHeader h)
        {
            yield return Field("Name", h.Name);
            yield return Field("PCode", h.PCode);
            yield return Field("Country", h.Country);
            yield return Field("Bundesland", h.Bundesland);
            yield return Field("DSource", h.DSource);
            yield return Field("Inhalt", h.Inhalt);
            yield return Field("Kennung", h.Kennung);
            yield return Field("Lat", h.Lat.ToString("R", Inv));
            yield return Field("Lon", h.Lon.ToString("R", Inv));
            yield return Field("Alt", h.Alt.ToString("R", Inv));
            yield return Field("TZone", h.TZone.ToString("R", Inv));
            yield return Field("Ztznint", h.Ztznint.ToString(Inv));
            yield return Field("Tm", h.Tm.ToString("R", Inv));
            yield return Field("Gm", h.Gm.ToString("R", Inv));
            yield return Field("NMin", h.NMin.ToString(Inv));
            yield return Field("NMax", h.NMax.ToString(Inv));
            yield return Field("Strahlungsgenerator", h.Strahlungsgenerator.ToString(Inv));
            // Only the date part is written, so any time of day on ZeitraumVon or ZeitraumBis is
            // lost on a round trip.
            yield return Field("ZeitraumVon", h.ZeitraumVon.ToString(DateFormat, Inv));
            yield return Field("ZeitraumBis", h.ZeitraumBis.ToString(DateFormat, Inv));
        }

        private static KeyValuePair<string, string> Field(string key, string value)
        {
            return new KeyValuePair<string, string>(key, value);
        }

        /// <summary>Reads the tag line and the header lines, leaving the reader after the DATA line (or at the end).</summary>
        internal static WbvHeader ReadHeader(TextReader reader, string fileName)
        {
            // An empty file (null first line), a line not starting with "WBV " or a non-integer
            // version fails here: "WBV 3" gives version 3, while "WBV3" or "WBV x" throw
            // FormatException.
            string first = reader.ReadLine();
            int version;
            if (first == null || !first.StartsWith(Tag + " ", StringComparison.Ordinal)
                || !int.TryParse(first.Substring(Tag.Length + 1).Trim(), NumberStyles.Integer, Inv, out version))
            {
                throw new FormatException(string.Format("{0} is not a WBV climate file.", fileName));
            }

            // The header starts from the constructor's defaults, so a key missing from the file
            // keeps its default, e.g. NMin 1 and NMax 8760.
            var header = new WbvHeader { Version = version };
            string line;
            // The loop ends at the DATA line, which it consumes, or at end of file; a file without
            // a DATA line therefore yields only a header, and any hourly reading that follows
            // meets end of file.
            while ((line = reader.ReadLine()) != null && line != DataLine)
            {
                if (line.Length == 0)
                {
                    continue;
                }
                // Only the first '=' splits the line: "Name=a=b" gives key Name and value "a=b"; a
                // line without '=' or starting with one throws.
                int eq = line.IndexOf('=');
                if (eq <= 0)
                {
                    throw new FormatException(string.Format("{0}: invalid header line \"{1}\".", fileName, line));
                }
                SetField(header, line.Substring(0, eq), line.Substring(eq + 1));
            }
            return header;
        }

        private static void SetField(WbvHeader h, string key, string value)
        {
            // Only the string fields map an empty value to null; for numeric and date keys an
            // empty value reaches Parse or ParseExact and throws FormatException.
            string text = value.Length == 0 ? null : value;
            // Keys are matched case-sensitively, and a key given twice leaves the later value in
            // the header.
            switch (key)
            {
                case "Name": h.Name = text; break;
                case "PCode": h.PCode = text; break;
                case "Country": h.Country = text; break;
                case "Bundesland": h.Bundesland = text; break;
                case "DSource": h.DSource = text; break;
                case "Inhalt": h.Inhalt = text; break;
                case "Kennung": h.Kennung = text; break;
                case "Lat": h.Lat = double.Parse(value, Inv); break;
                case "Lon": h.Lon = double.Parse(value, Inv); break;
                case "Alt": h.Alt = double.Parse(value, Inv); break;
                case "TZone": h.TZone = double.Parse(value, Inv); break;
                case "Ztznint": h.Ztznint = int.Parse(value, Inv); break;
                case "Tm": h.Tm = double.Parse(value, Inv); break;
                case "Gm": h.Gm = double.Parse(value, Inv); break;
                case "NMin": h.NMin = int.Parse(value, Inv); break;
                case "NMax": h.NMax = int.Parse(value, Inv); break;
                case "Strahlungsgenerator": h.Strahlungsgenerator = int.Parse(value, Inv); break;
                // ParseExact accepts only the exact yyyy-MM-dd shape, e.g. "2020-01-05";
                // "2020-1-5" throws FormatException.
                case "ZeitraumVon": h.ZeitraumVon = DateTime.ParseExact(value, DateFormat, Inv); break;
                case "ZeitraumBis": h.ZeitraumBis = DateTime.ParseExact(value, DateFormat, Inv); break;
                // Keys of later versions are skipped, so newer files stay readable.
            }
        }
    }
}
