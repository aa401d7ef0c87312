/*
 * Tests mnd_70 generation routines that read and write static globaldefinitions arrays. Each
 * array-based test sets the site, clears or fills exactly the inputs its routine reads, calls the
 * routine and checks the filled output, so no test depends on what an earlier one left. Tpsychro,
 * differbs_min and dirskart are called directly with values. WindDir reads its wind-rose file from
 * datadir, so that test writes one record into a temporary directory first.
 */
using System;
using System.IO;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class GenerationRoutineTests
    {
        [Fact]
        public void LastEveningOfTheYearFollowsItsOwnClimate()
        {
            SunTests.SetSite();
            // Cleared so that DayNrofMonth_dll starts from zeros, whatever an earlier test left in
            // it.
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            // Indices 0 to 12 are all set, so every month gets the same cold climate: mean -10,
            // range -20 to 5, and no global radiation.
            for (int m = 0; m <= 12; m++) { globaldefinitions.tti[m] = -10f; globaldefinitions.ghi[m] = 0f; globaldefinitions.thmini[m] = -20f; globaldefinitions.thmaxi[m] = 5f; }
            // All 365 days of a non-leap year get the daily mean -10, so no day pulls the last
            // evening toward a warmer value.
            for (int d = 0; d < 365; d++) globaldefinitions.taday[d] = -10f;
            Array.Clear(globaldefinitions.Gh, 0, globaldefinitions.Gh.Length);
            Array.Clear(globaldefinitions.ghdm, 0, globaldefinitions.ghdm.Length);

            mngen.TaGenHour2();

            // December 31 of a non-leap year ends its evening like December 30, not warming toward 0.
            Assert.InRange(globaldefinitions.ta[364, 23] - globaldefinitions.ta[363, 23], -1f, 1f);
        }

        [Fact]
        public void WetBulbTakesTheNearerTenthStep()
        {
            // Air 30, dew point 10 at 1013 hPa: the psychrometric balance is met at 17.89.
            Assert.InRange(mngen.Tpsychro(30f, 10f, 1013f), 17.85f, 17.95f);
        }

        [Fact]
        public void WindSectorsTurnTheShortWayTowardTheMeanDirection()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            // One wind-rose record (23 Singles) about 110 km north: all of January in sector 7 (centre 302.5).
            var rec = new float[23];
            // The site set below lies at 47 N, 8 E, 500 m, so a record at 48 N lies one degree of
            // latitude, about 111 km, to the north.
            rec[1] = 48f; rec[2] = 8f; rec[3] = 500f; rec[12] = 100f; rec[21] = 100f;
            // BinaryWriter writes each float as four bytes with no header, so the file holds
            // exactly the 23 values, 92 bytes.
            using (var w = new BinaryWriter(File.Create(dir + "windroses.rdm")))
                foreach (float v in rec) w.Write(v);

            globaldefinitions.datadir = dir;
            globaldefinitions.latrad = (float)(47 * Math.PI / 180);
            globaldefinitions.lonrad = (float)(8 * Math.PI / 180);
            globaldefinitions.altitude = 500f;
            globaldefinitions.STyp = 1;
            globaldefinitions.shfgt15 = false;
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            // Every month's mean direction is 100, the angle the expected turn is measured from.
            for (int m = 0; m < 12; m++) globaldefinitions.ddi[m] = 100;

            mngen.WindDir();
            Directory.Delete(dir, true);

            // 302.5 lies 157.5 degrees clockwise of 100, so the sector moves 3 steps clockwise to 77.5.
            double mean = 0;
            // Averages all 744 January hours (31 × 24) by adding each value divided by 744.
            for (int d = 0; d < 31; d++)
                for (int h = 0; h < 24; h++) mean += globaldefinitions.dd[d, h] / 744;
            Assert.InRange(mean, 55, 100);
        }

        [Fact]
        public void OvercastMinuteIsNearlyAllDiffuse()
        {
            // Clearness 0.1 and 0.15 of 1000 W/m2 extraterrestrial: Erbs 1 - 0.09 * clearness.
            Assert.InRange(mngen.differbs_min(100f, 1000f), 98.9f, 99.2f);
            // For 150 W/m² the clearness is 0.15, and 150 × (1 - 0.09 × 0.15) = 147.975; for 100
            // W/m², 100 × 0.991 = 99.1.
            Assert.InRange(mngen.differbs_min(150f, 1000f), 147.8f, 148.2f);
        }

        [Fact]
        public void SkartveitBeamIsContinuousWhereTheDiffuseBranchesJoin()
        {
            // Zenith 30 degrees, no neighbour readings; maxK = 0.95 * (0.83 - 0.56 * exp(-0.06 * 60)).
            double z = 30 * Math.PI / 180, maxK = 0.95 * (0.83 - 0.56 * Math.Exp(-0.06 * 60));
            Func<double, float> beam = k => mngen.dirskart(-999f, (float)(k * 1367 * Math.Cos(z)), -999f, -999f, (float)z, -999f, 1367f);

            // Beam values 0.0004 apart in clearness, on either side of maxK, may differ by at most
            // 2 W/m², so the two branches meet without a jump.
            Assert.InRange(beam(maxK + 0.0002) - beam(maxK - 0.0002), -2f, 2f);
        }
    }
}
