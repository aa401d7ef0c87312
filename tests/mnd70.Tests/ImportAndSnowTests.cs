/*
 * Runs three routines against hand-built input: the hourly import of a tab-separated file into
 * monthly diffuse means, the zonal dew point with its altitude correction, and the summer-time
 * shift of hourly values for a southern-hemisphere site.
 */
using System;
using System.IO;
using System.Text;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class ImportAndSnowTests
    {
        [Fact]
        public void ImportedDiffuseColumnGivesMonthlyMeans()
        {
            SunTests.SetSite();
            Sonne.DayNrofMonth_dll();
            Sonne.GHmaxHideEsra();

            // Diffuse 20 W/m2 from 11:00 to 15:00 and 0 otherwise: a monthly mean of 20 * 4 / 24.
            var csv = new StringBuilder("mn7 import\nm\tdm\th\tgh\tdh\n");
            // Hours run 1 to 24, so h 12 to 15 are the four rows of each day that hold 20. The dhi
            // range checks 80 / 24 = 3.33, and the global and diffuse columns carry the same
            // value.
            for (int m = 0; m < 12; m++)
                for (int d = 1; d <= Sonne.DaysPerMonth(m); d++)
                    for (int h = 1; h <= 24; h++)
                    {
                        int v = h >= 12 && h <= 15 ? 20 : 0;
                        csv.Append(m + 1).Append('\t').Append(d).Append('\t').Append(h).Append('\t').Append(v).Append('\t').Append(v).Append('\n');
                    }
            string file = Path.Combine(Path.GetTempPath(), "mnd70-imp-" + Guid.NewGuid().ToString("N") + ".txt");
            File.WriteAllText(file, csv.ToString());
            try { InterPolation.Import_hourly_values(file); }
            finally { File.Delete(file); }

            Assert.InRange(globaldefinitions.dhi[0], 3.3f, 3.4f);
            Assert.InRange(globaldefinitions.dhi[12], 3.3f, 3.4f);
        }

        [Fact]
        public void ZonalDewPointKeepsTheAltitudeCorrection()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-td-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            var txt = new StringBuilder();
            // Each month gets 31 lines of three comma-separated fields; only the first line of a
            // month has 5 in its second field, and every third field is 10.
            for (int j = 0; j < 12; j++)
                for (int k = 0; k < 31; k++)
                    txt.Append(k).Append(',').Append(k == 0 ? 5 : 0).Append(",10\r\n");
            File.WriteAllText(Path.Combine(dir, "zonalmean_td.txt"), txt.ToString());
            globaldefinitions.datadir = dir;
            globaldefinitions.MNReg = 5;
            globaldefinitions.latitude = 47f;
            // 1200 m lies 1000 m above 200 m, so the correction is 1000 × 0.004 = 4 and 10 becomes
            // the 6 asserted below.
            globaldefinitions.altitude = 1200f;
            for (int j = 0; j < 12; j++) globaldefinitions.tti[j] = 20f;
            try { InterPolation.zonalmean_td(); }
            finally { globaldefinitions.datadir = ""; Directory.Delete(dir, true); }

            // 10 at region 5, lowered by 0.004 K per metre above 200 m.
            Assert.Equal(6f, globaldefinitions.tdi[0], 3);
            Assert.Equal(6f, globaldefinitions.tdi[12], 3);
        }

        [Fact]
        public void SouthernSummerTimeShiftsTheSpringDays()
        {
            globaldefinitions.latitude = -30f;
            InterPolation.set_summertime_begin_end();
            // Each value equals its hour index, so a shifted hour reads h + 1: days 300 and 10 are
            // expected at 6 for hour 5, while day 200 keeps 5.
            for (int d = 0; d <= 365; d++)
                for (int h = 0; h < 24; h++) globaldefinitions.Gh[d, h] = h;
            InterPolation.correct_summertime(true, false, false, false, false, false, false, false);

            Assert.Equal(6f, globaldefinitions.Gh[300, 5]);
            Assert.Equal(6f, globaldefinitions.Gh[10, 5]);
            Assert.Equal(5f, globaldefinitions.Gh[200, 5]);
        }
    }
}
