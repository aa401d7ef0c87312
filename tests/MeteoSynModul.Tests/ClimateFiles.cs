using System;
using System.Globalization;
using System.IO;
using System.Text;

namespace MeteoSynModul.Tests
{
    /// <summary>Hourly climate files of one year in the formats the importers read (synthetic values).</summary>
    internal static class ClimateFiles
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        private static double G(int h) => Math.Max(0, 600 * Math.Sin(Math.PI * ((h % 24) - 6) / 12.0));

        private static double T(int h) => 9 + 9 * Math.Sin(2 * Math.PI * (h / 24 - 105) / 365.0);

        /// <summary>Meteonorm hourly .dat: name, "lat,lon,alt,zone" (degrees.minutes; longitude and zone west-positive), column names, tab-separated hours.</summary>
        public static string Meteonorm(string dir, string name, int hours = 8760)
        {
            var sb = new StringBuilder();
            sb.AppendLine("\"" + name + "\"");
            sb.AppendLine("52.31,-13.24,40,-1");
            sb.AppendLine("Meteonorm hourly values");
            sb.AppendLine("m\tdm\th\tGh\tTa\tFF\tRH");
            for (int h = 0; h < hours; h++)
                sb.AppendLine(string.Format(Inv, "{0}\t{1}\t{2}\t{3:0.0}\t{4:0.0}\t3.1\t75", h / 730 + 1, h / 24 % 31 + 1, h % 24 + 1, G(h), T(h)));
            return Write(dir, name + ".dat", sb);
        }

        /// <summary>SolarGIS hourly .csv (comma layout): site line with time zone, column names, 8760 hours.</summary>
        public static string SolarGis(string dir, string name)
        {
            var sb = new StringBuilder();
            sb.AppendLine("Site," + name + ",DE,SolarGIS,52.43,13.53,40,UTC+1");
            sb.AppendLine("Date,GHI (W/m^2),Dry-bulb (C),Wspd (m/s),RHum (%)");
            var start = new DateTime(2015, 1, 1);
            for (int h = 0; h < 8760; h++)
                sb.AppendLine(string.Format(Inv, "{0:yyyy-MM-dd HH:mm},{1:0.0},{2:0.0},2.5,70", start.AddHours(h), G(h), T(h)));
            return Write(dir, name + ".csv", sb);
        }

        /// <summary>Test reference year .dat: German header lines, data rows after "***" (T in column 9, G as columns 14 + 15).</summary>
        public static string Try(string dir, string name)
        {
            var sb = new StringBuilder();
            sb.AppendLine("Testreferenzjahr TRY");
            sb.AppendLine("Station: " + name + "  Klimaregion 4");
            sb.AppendLine("Bezugszeitraum : 1995-2012");
            sb.AppendLine("Lage: 52\uFFFD22'N <. 13\uFFFD03'O <. 81 Meter über NN");
            sb.AppendLine("***");
            for (int h = 0; h < 8760; h++)
                sb.AppendLine(string.Format(Inv, "4 {0} {1} {2} 1 5 270 3.0 1013 {3:0.0} 8 75 0 0 {4:0.0} {5:0.0} 300 0", h / 730 + 1, h / 24 % 31 + 1, h % 24 + 1, T(h), G(h) * 0.6, G(h) * 0.4));
            return Write(dir, name + ".dat", sb);
        }

        private static string Write(string dir, string fileName, StringBuilder sb)
        {
            Directory.CreateDirectory(dir);
            var file = Path.Combine(dir, fileName);
            File.WriteAllText(file, sb.ToString(), new UTF8Encoding(false));
            return file;
        }
    }
}
