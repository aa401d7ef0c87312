/*
 * Tests the hourly entry get_meteo_gardazo_h when its data are missing or unreadable, using an
 * empty temporary directory, and the sun position routines of Sonne at a fixed site. Row 0, column
 * 8761 of the result table carries the run's status. Without a database it must be 12, with data
 * cells set to -999. When the calculation throws, it must be -999. SunTests sets the site and day
 * 171 in its constructor, which runs before each of its tests, and offers SetSite to the
 * generation routine tests.
 */
using System;
using System.IO;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class GeneratorTests
    {
        [Fact]
        public void HourlyRunWithoutTheWeatherDatabaseReportsStatus12()
        {
            // The trailing separator is needed because file names are appended to the directory by
            // plain string concatenation.
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            var imp = new mnd_class1.impdata();
            imp.Initialize();

            mnd_class1.f8763_4s result = mnd_module1.get_meteo_gardazo_h("0", "Bern", 46.95f, 7.45f, 540f, 1f, 0, 2000, 2005, imp, dir, 1);
            Directory.Delete(dir, true);

            // Status 12 sits in row 0 past the 8760 hours. The first hour of row 0 and the last
            // hour of row 3 hold the -999 marker.
            Assert.Equal(12f, result.fd[0, 8761]);
            Assert.Equal(-999f, result.fd[0, 0]);
            Assert.Equal(-999f, result.fd[3, 8759]);
        }

        [Fact]
        public void HourlyRunWhoseCalculationFailsDoesNotReportSuccess()
        {
            // The database file is there but cannot be read, so the calculation throws with a text message.
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            File.WriteAllText(dir + "dat2010pw.mdb", "");
            var imp = new mnd_class1.impdata();
            imp.Initialize();

            mnd_class1.f8763_4s result = mnd_module1.get_meteo_gardazo_h("0", "Bern", 46.95f, 7.45f, 540f, 1f, 0, 2000, 2005, imp, dir, 1);
            Directory.Delete(dir, true);

            // Only the status is checked: the run must not report the value expected for success.
            Assert.Equal(-999f, result.fd[0, 8761]);
        }
    }

    public class SunTests
    {
        public SunTests()
        {
            SetSite();
            Sonne.SetDay(171);
        }

        // A site at 47 N, 8 E, 500 m in zone +1, which the generation routine tests use too.
        internal static void SetSite()
        {
            globaldefinitions.latitude = 47f;
            globaldefinitions.longitude = 8f;
            globaldefinitions.altitude = 500f;
            globaldefinitions.IZZone = 1f;
            globaldefinitions.IZRS = -0.5f;
            // SetLocation is called after the site globals are written, so it works from this
            // site.
            Sonne.SetLocation();
        }

        [Fact]
        public void SunStandsHighestAtSolarNoonDueSouth()
        {
            double bestTime = 0, bestSin = -2, aziAtBest = 0;
            // Steps from 10:00 to 15:00 in 0.01 h (36 s), keeping the time and the Azs of the
            // largest sinhs.
            for (double t = 10; t <= 15; t += 0.01)
            {
                Sonne.Sonnenwinkel((float)t, false);
                if (globaldefinitions.sinhs > bestSin) { bestSin = globaldefinitions.sinhs; bestTime = t; aziAtBest = globaldefinitions.Azs; }
            }

            // 90 - 47 + 23.44 degrees at about 12:28 standard time (8 degrees east in zone +1).
            Assert.InRange(Math.Asin(bestSin) * 180 / Math.PI, 66.1, 66.7);
            // The site lies 7° west of its zone meridian at 15° E, at 4 minutes per degree: noon
            // near 12:28, about 12.47 h.
            Assert.InRange(bestTime, 12.35, 12.6);
            Assert.InRange(aziAtBest, -0.05, 0.05);
        }

        [Fact]
        public void HourlySunshareCountsTheSunlitPartOfTheHour()
        {
            Sonne.Sonnenwinkel(0, true);
            Assert.Equal(0f, globaldefinitions.sunpart);

            Sonne.Sonnenwinkel(12, true);
            Assert.Equal(1f, globaldefinitions.sunpart, 3);
            Assert.True(globaldefinitions.sinhs > 0.9f);

            // Sunrise near 4:37 standard time falls inside the hour 4:00-5:00.
            Sonne.Sonnenwinkel(4, true);
            // With sunrise near 4:37, about 23 of the hour's 60 minutes are sunlit, roughly 0.38.
            Assert.InRange(globaldefinitions.sunpart, 0.3f, 0.45f);
            Assert.True(globaldefinitions.sinhs > 0f);
        }
    }
}
