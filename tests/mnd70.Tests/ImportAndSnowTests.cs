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
        public void ZonalDewPointKeepsTheAltitudeCorrection()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-td-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            var txt = new StringBuilder();
            for (int j = 0; j < 12; j++)
                for (int k = 0; k < 31; k++)
                    txt.Append(k).Append(',').Append(k == 0 ? 5 : 0).Append(",10\r\n");
            File.WriteAllText(Path.Combine(dir, "zonalmean_td.txt"), txt.ToString());
            globaldefinitions.datadir = dir;
            globaldefinitions.MNReg = 5;
            globaldefinitions.latitude = 47f;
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
            for (int d = 0; d <= 365; d++)
                for (int h = 0; h < 24; h++) globaldefinitions.Gh[d, h] = h;
            InterPolation.correct_summertime(true, false, false, false, false, false, false, false);

            Assert.Equal(6f, globaldefinitions.Gh[300, 5]);
            Assert.Equal(6f, globaldefinitions.Gh[10, 5]);
            Assert.Equal(5f, globaldefinitions.Gh[200, 5]);
        }
    }
}
