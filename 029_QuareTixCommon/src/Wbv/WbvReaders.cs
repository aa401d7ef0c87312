using System;
using System.IO;

namespace QuareTix.Common
{
    /// <summary>Reads only the header of a WBV climate file.</summary>
    public static class WbvHeaderReader
    {
        /// <summary>Throws FileNotFoundException for a missing file and FormatException for one that is not a WBV file.</summary>
        public static WbvHeader GetHeader(string fileName)
        {
            using (var reader = new StreamReader(fileName, WbvFormat.FileEncoding, true))
            {
                return WbvFormat.ReadHeader(reader, fileName);
            }
        }
    }

    /// <summary>Reads a whole WBV climate file.</summary>
    public static class WbvFileReader
    {
        /// <summary>
        /// Header and hours NMin..NMax; the content keeps a full year of time steps, hours the
        /// file does not hold stay zero. A file without all its hours throws FormatException.
        /// </summary>
        public static WbvFile GetFileContent(string fileName)
        {
            using (var reader = new StreamReader(fileName, WbvFormat.FileEncoding, true))
            {
                WbvHeader header = WbvFormat.ReadHeader(reader, fileName);
                var content = new WbvContent();
                int hours = header.NMax - header.NMin + 1;
                if (header.NMin < 1 || hours < 0)
                {
                    throw new FormatException(string.Format("{0}: invalid hour range {1}..{2}.", fileName, header.NMin, header.NMax));
                }
                while (content.TimeSteps.Count < header.NMax)
                {
                    content.TimeSteps.Add(new TimeStep());
                }
                for (int i = 0; i < hours; i++)
                {
                    string line = reader.ReadLine();
                    string[] parts = line == null ? null : line.Split(WbvFormat.Separator);
                    if (parts == null || parts.Length != 4)
                    {
                        throw new FormatException(string.Format("{0}: hour {1} is missing or incomplete.", fileName, header.NMin + i));
                    }
                    TimeStep step = content.TimeSteps[header.NMin - 1 + i];
                    step.G = double.Parse(parts[0], WbvFormat.Inv);
                    step.T = double.Parse(parts[1], WbvFormat.Inv);
                    step.F = double.Parse(parts[2], WbvFormat.Inv);
                    step.H = double.Parse(parts[3], WbvFormat.Inv);
                }
                return new WbvFile { Header = header, Content = content };
            }
        }
    }
}
