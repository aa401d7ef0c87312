/*
 * Static helpers read, build and write the same line-based data files as DatFile, and one instance
 * path builds them from MeteonormHours. A file is a quoted name line, a coordinates line, an empty
 * line and a tab-separated column line, followed by 8760 rows of four tab-terminated values.
 * ChangeFirstLineAndGetFilename derives a subfolder and file name from the first line, and the
 * SaveDat overloads write the lines in Latin-1.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;

namespace QuareTix.MeteoSynModul
{
    public class DatFileFormat
    {
        /// <summary>
        /// Null until the instance GetDatFileFormat runs on this object.
        /// </summary>
        private MeteonormHours hours;

        public static DatFile ChangeFirstLineAndGetFilename(DatFile datfile)
        {
            string firstLine = datfile.Content[0];
            // Lazy name with an optional space and two capitals before the closing quote: "Bern
            // CH" gives group 1 "Bern and group 2 CH, so the line becomes "Bern", the path gains
            // CH and the name becomes Bern.dat. A line with fewer than two quote characters cannot
            // match and takes the else branch.
            var regex = new Regex("(\".*?)(?: ([A-Z][A-Z])){0,1}\"");
            if (regex.IsMatch(firstLine))
            {

                var split = regex.Split(firstLine);

                datfile.Content[0] = string.Format("{0}\"", split[1]);
                datfile.SetPath(Path.Combine(datfile.FilePath, split[2]));
                datfile.SetFileName(split[1].Replace("\"", string.Empty) + ".dat");

            }
            else
            {
                // Quotes are stripped and the path stays unchanged, so a line Bern gives Bern.dat.
                datfile.SetFileName(firstLine.Replace("\"", string.Empty) + ".dat");
            }

            return datfile;
        }

        public static DatFile GetContent(DatFile dat)
        {
            dat.Content.Clear();
            // Uses Latin-1, the same encoding SaveDat writes.
            using (StreamReader sr = new StreamReader(Path.Combine(dat.FilePath, dat.FileName), Encoding.GetEncoding("iso-8859-1")))
            {
                while (!sr.EndOfStream)
                {
                    dat.Content.Add(sr.ReadLine());
                }
            }
            return dat;
        }

        public static List<string> GetContent(string file)
        {
            var list = new List<string>();
            // Unlike the Latin-1 overload above, this reader uses the StreamReader default of
            // UTF-8 with byte-order-mark detection, so accented characters in a Latin-1 file
            // decode differently.
            using (StreamReader sr = new StreamReader(file))
            {
                while (!sr.EndOfStream)
                {
                    list.Add(sr.ReadLine());
                }
            }
            return list;
        }

        public static List<string> GetDatFileFormat(Location location, SelraTorHours hours)
        {
            List<string> datfile = CreateHeader(location);

            // Each series must hold at least 8760 values, and index i fills row i. Every field
            // ends in a tab, so a row also ends in one: Ta 12.34, Gh 250.6, FF 3.46 and RH 80 give
            // 12.3, 251, 3.5 and 80.0.
            for (int i = 0; i < 8760; i++)
            {
                datfile.Add(string.Format(CultureInfo.InvariantCulture, "{0:0.0}\t", hours.Ta[i])
                            + string.Format(CultureInfo.InvariantCulture, "{0:0}\t", hours.Gh[i])
                            + string.Format(CultureInfo.InvariantCulture, "{0:0.0}\t", hours.FF[i])
                            + string.Format(CultureInfo.InvariantCulture, "{0:0.0}\t", hours.RH[i]));

            }

            return datfile;
        }

        public static string PrepareDatFile(string file)
        {
            var returnString = "nix";
            return returnString;
        }

        public static DatFile SaveDat(DatFile dat)
        {
            StreamWriter streamWriter = null;
            try
            {
                DirectoryInfo dir = new DirectoryInfo(dat.FilePath);
                if (!dir.Exists)
                {
                    dir.Create();
                }
                // Unlike DatFile.SaveDat, the file name is used as it is; false overwrites any
                // existing file.
                streamWriter = new StreamWriter(Path.Combine(dat.FilePath, dat.FileName), false, Encoding.GetEncoding("iso-8859-1"));
                foreach (string line in dat.Content)
                {
                    streamWriter.WriteLine(line);
                }
            }
            finally
            {
                if (streamWriter != null)
                {
                    streamWriter.Close();
                }
            }

            return dat;

        }

        public static void SaveDat(string filePath, List<string> datFile)
        {
            StreamWriter streamWriter = null;
            try
            {
                // No folder is created here, so the directory of filePath must already exist.
                streamWriter = new StreamWriter(filePath, false, Encoding.GetEncoding("iso-8859-1"));
                foreach (string line in datFile)
                {
                    streamWriter.WriteLine(line);
                }
            }
            finally
            {
                if (streamWriter != null)
                {
                    streamWriter.Close();
                }
            }
        }

        public List<string> GetDatFileFormat(Location location, MeteonormHours _hours)
        {
            // Must be stored before the loop, because GetLine reads this field rather than a
            // parameter.
            hours = _hours;
            var result = new List<string>();

            result.Add("\"" + location.Name + "\"");
            // Longitude and time zone are written negated, as CreateHeader writes them.
            result.Add(GeoHelper.GetDecimalToGradString(location.Lat) + "," + GeoHelper.GetDecimalToGradString(-1 * location.Lon) + "," + String.Format(CultureInfo.InvariantCulture, "{0:0}", location.Alt) + "," + String.Format(CultureInfo.InvariantCulture, "{0:0}", -1 * location.TZone) + ",-30");
            result.Add(String.Empty);
            result.Add("Ta\tGh\tFF\tRH");

            for (int i = 0; i < 8760; i++)
            {
                string dat = GetLine(i);
                result.Add(dat);
            }

            return result;

        }

        #region private

        /// <summary>
        /// Used by the static GetDatFileFormat; it writes the same four lines as the instance
        /// overload and DatFile's CreateHeader.
        /// </summary>
        private static List<string> CreateHeader(Location location)
        {
            var list = new List<string>();
            list.Add("\"" + location.Name + "\"");
            list.Add(GeoHelper.GetDecimalToGradString(location.Lat) + "," + GeoHelper.GetDecimalToGradString(-1 * location.Lon) + "," + String.Format(CultureInfo.InvariantCulture, "{0:0}", location.Alt) + "," + String.Format(CultureInfo.InvariantCulture, "{0:0}", -1 * location.TZone) + ",-30");
            list.Add(string.Empty);
            list.Add("Ta\tGh\tFF\tRH");
            return list;

        }


        private string GetLine(int i)
        {
            // The four values come from hours' T, G, F and H for index i, in that order, with the
            // same formats as the static overload.
            return string.Format(CultureInfo.InvariantCulture, "{0:0.0}\t",hours.T(i))
                        + string.Format(CultureInfo.InvariantCulture, "{0:0}\t", hours.G(i))
                        + string.Format(CultureInfo.InvariantCulture, "{0:0.0}\t", hours.F(i))
                        + string.Format(CultureInfo.InvariantCulture, "{0:0.0}\t", hours.H(i));
        }
        #endregion
    }
}
