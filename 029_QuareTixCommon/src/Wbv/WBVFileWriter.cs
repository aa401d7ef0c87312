/*
 * Writes a WbvHeader and its WbvContent as one WBV text file in the layout that WbvFormat
 * describes. It writes the tag line with the version, then one Key=Value line per header field in
 * the order HeaderFields yields them. The DATA line follows, then one G;T;F;H line per hour from
 * NMin to NMax.
 */
using System.IO;

namespace QuareTix.Common
{
    /// <summary>Writes WBV climate files.</summary>
    public interface IWBVFileWriter
    {
        void Write(string fileName, WbvHeader header, WbvContent content);
    }

    /// <summary>Writes the header and the hours NMin..NMax of the content; an existing file is replaced.</summary>
    public class WBVFileWriter : IWBVFileWriter
    {
        public void Write(string fileName, WbvHeader header, WbvContent content)
        {
            // The false argument truncates an existing file instead of appending; FileEncoding is
            // UTF-8 without a byte-order mark.
            using (var writer = new StreamWriter(fileName, false, WbvFormat.FileEncoding))
            {
                writer.WriteLine(WbvFormat.Tag + " " + header.Version.ToString(WbvFormat.Inv));
                foreach (var field in WbvFormat.HeaderFields(header))
                {
                    // A null string field is written as an empty value, which ReadHeader turns
                    // back into null.
                    writer.WriteLine(field.Key + "=" + (field.Value ?? string.Empty));
                }
                writer.WriteLine(WbvFormat.DataLine);
                for (int hour = header.NMin; hour <= header.NMax; hour++)
                {
                    // Hours are 1-based and list indices 0-based, so hour 1 is TimeSteps[0] and
                    // hour 8760 is TimeSteps[8759]; an NMin of 0 or an NMax above the list's count
                    // throws ArgumentOutOfRangeException part-way through, leaving a partly
                    // written file.
                    TimeStep step = content.TimeSteps[hour - 1];
                    // The "R" format under invariant culture writes each double so that
                    // double.Parse reads back the same value.
                    writer.WriteLine(string.Join(WbvFormat.Separator.ToString(),
                        step.G.ToString("R", WbvFormat.Inv), step.T.ToString("R", WbvFormat.Inv),
                        step.F.ToString("R", WbvFormat.Inv), step.H.ToString("R", WbvFormat.Inv)));
                }
            }
        }
    }
}
