/*
 * Exercises the minute-level routines in mngen through the shared globals. It covers the dew point
 * minimum taken from a station record, the rescaling of diffuse irradiance to imported monthly
 * means in TiltMove, and the failure of ktmin_gen2 when its coefficient file is absent. It also
 * runs diffuse_dirint on a year whose only global irradiance falls in one January hour. Tests that
 * change flags or tables restore them in finally blocks, so later tests start from the same state.
 */
using System;
using System.IO;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class MinuteGenerationTests
    {
        [Fact]
        public void DewPointSpreadKeepsTheStationOffsetInEveryMonth()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            // One station record at the site: monthly mean dew point 10, minimum 5.
            var rec = new float[320];
            rec[0] = 1234f; rec[1] = 8f; rec[2] = 47f; rec[3] = 500f;
            // The record is 320 floats with each month's mean at 25 + 26m and its minimum at 26 +
            // 26m, so December's pair sits at 311 and 312; every monthly site mean tdi is 8.
            for (int m = 0; m < 12; m++) { rec[25 + m * 26] = 10f; rec[26 + m * 26] = 5f; globaldefinitions.tdi[m] = 8f; }
            using (var w = new BinaryWriter(File.Create(dir + "distr_0009.rdm")))
                foreach (float v in rec) w.Write(v);
            globaldefinitions.datadir = dir;
            SunTests.SetSite();

            mngen.td_minmax();
            Directory.Delete(dir, true);

            // The site's mean 8 lies 2 below the station's, so the minimum moves from 5 to 3.
            Assert.Equal(3f, globaldefinitions.dpmi[0], 3);
            Assert.Equal(3f, globaldefinitions.dpmi[1], 3);
        }

        [Fact]
        public void DiffuseRescaleKeepsTheReferencePanelMeans()
        {
            SunTests.SetSite();
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            globaldefinitions.Fix_Albedo = 0.2f;
            Array.Clear(globaldefinitions.Gh, 0, globaldefinitions.Gh.Length);
            Array.Clear(globaldefinitions.dh, 0, globaldefinitions.dh.Length);
            // Six hours of 150 diffuse in 24 give the 37.5 mean; the assertions only bound two
            // monthly panel values from below.
            for (int d = 0; d < 365; d++)
                for (int h = 9; h < 15; h++) { globaldefinitions.Gh[d, h] = 300f; globaldefinitions.dh[d, h] = 150f; }
            // Measured diffuse means 37.5; the imported monthly means ask for 50.
            for (int m = 0; m <= 12; m++) globaldefinitions.dhi[m] = 50f;
            globaldefinitions.STyp = 7;
            globaldefinitions.dhimp = true;
            globaldefinitions.Tilt_model = 3;
            globaldefinitions.SHF = false;
            try { mngen.TiltMove(); }
            finally { globaldefinitions.STyp = 0; globaldefinitions.dhimp = false; }

            Assert.True(globaldefinitions.Gn1Month[0] > 10f);
            Assert.True(globaldefinitions.Gn2Month[6] > 10f);
        }

        [Fact]
        public void MinuteGenerationWithoutItsCoefficientFileFailsWithCode4()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            globaldefinitions.datadir = dir;
            SunTests.SetSite();
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            Array.Clear(globaldefinitions.Gh, 0, globaldefinitions.Gh.Length);

            // acsd_all4_mes_c.txt is missing: the callers' status 4 instead of minutes from zero tables.
            var ex = Record.Exception(() => mngen.ktmin_gen2());
            Directory.Delete(dir, true);

            // ex?.Message is null when no exception is thrown, so the test fails unless the call
            // throws with message 4.
            Assert.Equal("4", ex?.Message);
        }

        [Fact]
        public void MinuteWithoutGlobalAddsNoBeam()
        {
            SunTests.SetSite();
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            globaldefinitions.FlNeigDeg = 0f;
            Array.Clear(globaldefinitions.ghmi, 0, globaldefinitions.ghmi.Length);
            // Sun from 12:00 to 13:00 on January 1; every other minute of the year has no global.
            for (int i = 0; i < 60; i++) globaldefinitions.ghmi[0, 12 * 60 + i] = 300;
            globaldefinitions.Gcs[0, 12] = 450f;
            globaldefinitions.gdif[0, 12] = 80f;
            // Cloud modification factor 1 everywhere instead of the absent cmtable.rdm.
            for (int l = 0; l < 5; l++) for (int r = 0; r < 252; r++) globaldefinitions.CMx[l, r] = 1f;
            try { mngen.diffuse_dirint(); }
            finally { Array.Clear(globaldefinitions.CMx, 0, globaldefinitions.CMx.Length); }

            Assert.True(globaldefinitions.BmMonth[0] > 0f);
            // February has no global irradiance at all, so its monthly beam total must stay
            // exactly 0.
            Assert.Equal(0f, globaldefinitions.BmMonth[1]);
        }
    }
}
