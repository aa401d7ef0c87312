/*
 * Checks that the dry-record routines turn monthly wind components into a direction and map a
 * station index to its record number.
 */
using System;
using System.IO;
using mnd_70;
using Xunit;

namespace mnd70.Tests
{
    public class DryRecordTests
    {
        [Fact]
        public void SoutherlyComponentTurnsTheDirectionSouthOfEast()
        {
            string dir = Path.Combine(Path.GetTempPath(), "mnd70-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dir);
            var rec = new float[144];
            rec[0] = 3f;    // east component, January
            rec[12] = -4f;  // north component, January
            rec[96] = 5f;   // speed, January
            using (var w = new BinaryWriter(File.Create(dir + "drymm2.rdm")))
                foreach (float v in rec) w.Write(v);

            globaldefinitions.datadir = dir;
            globaldefinitions.DRYNr = 1;
            // The file holds one 144-float record for DRYNr 1; atan(-4 / 3) is -53.13 degrees, so
            // the direction is expected at 143 once the fraction is dropped.
            InterPolation.DRYm();
            Directory.Delete(dir, true);

            // 90 - atan(-4 / 3) = 143.13 degrees.
            Assert.Equal(143, globaldefinitions.ddi[0]);
            Assert.Equal(143, globaldefinitions.ddi[12]);
        }

        [Fact]
        public void SamedanHasItsOwnDryRecord()
        {
            globaldefinitions.SIndex = 113;
            // Station index 113 is expected to map to record 1.
            InterPolation.DRYNummer();
            Assert.Equal(1, globaldefinitions.DRYNr);
        }
    }
}
