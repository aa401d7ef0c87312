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
            globaldefinitions.latitude = 47f;
            globaldefinitions.longitude = 8f;
            globaldefinitions.altitude = 500f;
            globaldefinitions.IZZone = 1f;
            globaldefinitions.IZRS = -0.5f;
            Sonne.SetLocation();
            Array.Clear(globaldefinitions.sy, 0, globaldefinitions.sy.Length);
            Sonne.DayNrofMonth_dll();
            for (int m = 0; m <= 12; m++) { globaldefinitions.tti[m] = -10f; globaldefinitions.ghi[m] = 0f; globaldefinitions.thmini[m] = -20f; globaldefinitions.thmaxi[m] = 5f; }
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
    }
}
