using System;
using System.IO;
using System.Reflection;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class DailyGenerationTests
    {
        /// <summary>
        /// Beam of 20 June 11-12 h, which DiffuseBeam2 splits off its global of 400 W/m² (diffuse
        /// missing), with the dew point td of every hour and a cloud table whose moisture column l
        /// holds 0.1 (l + 1).
        /// </summary>
        private static float NoonBeam(float dewPoint)
        {
            SunTests.SetSite();
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            for (int l = 0; l <= 4; l++)
                for (int r = 0; r <= 251; r++) globaldefinitions.CMx[l, r] = 0.1f * (l + 1);
            Array.Clear(globaldefinitions.Gh, 0, globaldefinitions.Gh.Length);
            Array.Clear(globaldefinitions.dh, 0, globaldefinitions.dh.Length);
            Array.Clear(globaldefinitions.dhiori, 0, globaldefinitions.dhiori.Length);
            globaldefinitions.SHF = false;
            globaldefinitions.diffuse_model = 0;
            for (int d = 0; d <= 365; d++)
                for (int h = 0; h < 24; h++) globaldefinitions.td[d, h] = dewPoint;
            for (int h = 10; h <= 12; h++)
            {
                globaldefinitions.Gh[171, h] = 400f;
                globaldefinitions.dh[171, h] = -999f;
            }

            mngen.DiffuseBeam2();

            return globaldefinitions.Bm[171, 11];
        }

        [Fact]
        public void ColdDryHourTakesTheDriestMoistureClass()
        {
            float withoutDewPoint = NoonBeam(-999f);
            // Dew point -10 gives a moisture value of 0.46, below the first limit of 1: column 0.
            float cold = NoonBeam(-10f);

            Assert.True(withoutDewPoint > 0);
            Assert.Equal(0.2, cold / withoutDewPoint, 4);
        }

        [Fact]
        public void FailedCalculationWithATextMessageStillFillsTheTable()
        {
            // An empty database file and no data files: the calculation fails with a message that is not a number.
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            File.WriteAllText(dir + "dat2010pw.mdb", "");
            globaldefinitions.userdir = "";
            var daily = typeof(mnd_class1).Assembly.GetType("mnd_70.mnd_module1").GetMethod("get_meteo_etu_d", BindingFlags.NonPublic | BindingFlags.Static);
            var ret = (mnd_class1.f367_15s)daily.Invoke(null, new object[] { 47f, 8f, 500f, 1f, (short)0, dir, dir, "-999",
                (short)1, (short)1, (short)0, (short)0, (short)0, (short)0, (short)0, (short)0, (short)0, (short)0, (short)1 });
            globaldefinitions.userdir = "";
            Directory.Delete(dir, true);

            // Status -999 as in the other routines, and the table is still filled (reference period 2000-2009).
            Assert.Equal(-999f, ret.fd[0, 366]);
            Assert.Equal(2000f, ret.fd[0, 365]);
        }
    }
}
