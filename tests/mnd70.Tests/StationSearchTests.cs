using System;
using System.IO;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class StationSearchTests
    {
        [Fact]
        public void ZeroRegionCellTakesTheCodeTwoColumnsLeft()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            // y 100 reads record 40, x 500 reads column 4; column 4 is 0 and column 2 holds code 5.
            var grid = new byte[40 * 144];
            BitConverter.GetBytes((short)5).CopyTo(grid, 39 * 144 + 2 * 2);
            File.WriteAllBytes(dir + "SRegRast.rdm", grid);

            short zone = InterPolation.SRegion(dir, 500f, 100f);
            Directory.Delete(dir, true);

            // Code 5 maps to zone 4; the zero cell alone would give zone 1.
            Assert.Equal(4, zone);
        }
    }
}
