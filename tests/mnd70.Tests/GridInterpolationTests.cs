/*
 * Checks that the grid readers return the stored value at the edges of their grids: the last rows
 * of the European satellite grid, both sides of the date line in the global grid, a value just
 * above the raised lower limit, and the pole in the zonal temperature table. Each test writes its
 * own file into a fresh temporary directory and points globaldefinitions.datadir at it. It then
 * sets the site globals, calls one routine and deletes the directory before asserting.
 */
using System;
using System.IO;
using System.Linq;
using mnd_70;
using Xunit;

// The routines share the module's globals (site, sun, data directory), so no two tests run at once.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace mnd70.Tests
{
    public class GridInterpolationTests
    {
        // Writes a random-access grid file of Short values: rows from firstRow (1-based) on hold 150, the rows before 0.
        static string WriteGrid(string name, int recordBytes, int rows, int firstRow = 1)
        {
            // A new GUID-named directory for each call keeps tests from reading each other's
            // files; the returned path ends in a separator because callers append the file name
            // directly.
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            using (var w = new BinaryWriter(File.Create(dir + name)))
            {
                // SetLength first fills the whole file with zero bytes, so only the rows from
                // firstRow on hold 150. With 1800 rows of 4900 bytes and firstRow 1799, the seek
                // lands at 1798 × 4900 = 8,810,200, and 2 × 4900 / 2 = 4900 shorts fill the last
                // two rows.
                w.BaseStream.SetLength((long)rows * recordBytes);
                w.Seek((firstRow - 1) * recordBytes, SeekOrigin.Begin);
                for (int i = 0; i < (rows - firstRow + 1) * recordBytes / 2; i++) w.Write((short)150);
            }
            return dir;
        }

        [Fact]
        public void EuropeanGridReadsItsLastRow()
        {
            Sonne.Monatsname_dll();
            globaldefinitions.datadir = WriteGrid("Gsat_01_eu_v72.rdm", 4900, 1800, 1799);
            globaldefinitions.latitude = 27.035f;
            globaldefinitions.longitude = 10f;

            float v = InterPolation.GhInt_Sat_hr(0);
            Directory.Delete(globaldefinitions.datadir, true);

            Assert.Equal(150f, v, 2);
        }

        [Fact]
        public void GlobalGridWrapsAtTheDateLine()
        {
            Sonne.Monatsname_dll();
            globaldefinitions.datadir = WriteGrid("Gsat_01_v72.rdm", 2160, 10);
            globaldefinitions.gcsi[0] = 160f;
            globaldefinitions.latitude = 60.9f;
            globaldefinitions.longitude = 179.9f;
            // Every cell holds 150, so both longitudes must give 150 whichever cells on either
            // side of the date line they pick.
            float east = InterPolation.GhInt_Sat(0);
            globaldefinitions.longitude = -179.95f;
            float west = InterPolation.GhInt_Sat(0);
            Directory.Delete(globaldefinitions.datadir, true);

            Assert.Equal(150f, east, 2);
            Assert.Equal(150f, west, 2);
        }

        [Fact]
        public void ValueJustAboveTheRaisedLimitIsKept()
        {
            Sonne.Monatsname_dll();
            globaldefinitions.datadir = WriteGrid("Gsat_01_v72.rdm", 2160, 10);
            // 150 is 17.6 % of the clear-sky 850: above the 15 % to which values from 10 % are raised.
            globaldefinitions.gcsi[0] = 850f;
            globaldefinitions.latitude = 60.9f;
            globaldefinitions.longitude = 179.9f;
            float v = InterPolation.GhInt_Sat(0);
            Directory.Delete(globaldefinitions.datadir, true);

            Assert.Equal(150f, v, 2);
        }

        [Fact]
        public void ZonalTemperatureAtThePoleReadsTheLastZone()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            File.WriteAllText(dir + "zonalmean_high_tt.txt", string.Join(",", Enumerable.Repeat("-20", 12 * 36)));
            globaldefinitions.datadir = dir;
            globaldefinitions.latitude = 90f;
            globaldefinitions.altitude = 100f;
            // Preset to 7 so that -20 can only come from the routine; tti[12] is never set here.
            for (int k = 0; k < 12; k++) globaldefinitions.tti[k] = 7f;

            InterPolation.ZonalMean_TT();
            Directory.Delete(dir, true);

            Assert.Equal(-20f, globaldefinitions.tti[0]);
            Assert.Equal(-20f, globaldefinitions.tti[12], 3);
        }
    }
}
