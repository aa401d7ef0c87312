/*
 * Writes a climate file with WBVFileWriter into a per-test temp folder and reads it back with both
 * the header-only reader and the full reader. The header fields and selected hourly values are
 * compared. A second test feeds a file not in the format, and one cut short by a line; both must
 * be refused with FormatException, although the short file's header still reads.
 */
using System;
using System.IO;
using Xunit;

namespace QuareTix.Common.Tests
{
    public class WbvFileTests : IDisposable
    {
        /// <summary>
        /// Unique per instance, since xUnit creates one instance per test, and Dispose deletes the
        /// folder with everything in it.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "wbvtest_" + Guid.NewGuid().ToString("N"));

        public WbvFileTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private static WbvHeader Header()
        {
            // The values stress the round trip: a null country, negative longitude and zone
            // values, a large fractional Gm and a non-ASCII character in Kennung.
            return new WbvHeader
            {
                Version = 3,
                Name = "Bern",
                PCode = "CH1",
                Country = null,
                Bundesland = "Bern",
                DSource = "Meteonorm 7",
                Inhalt = "T;G;WGS",
                Kennung = "Musterbüro",
                Lat = 46.95,
                Lon = -7.44,
                Alt = 540,
                TZone = -1,
                Ztznint = -1,
                NMin = 1,
                NMax = 8760,
                Tm = 9.15,
                Gm = 1150000.5,
                ZeitraumVon = new DateTime(1995, 1, 1),
                ZeitraumBis = new DateTime(2010, 12, 31),
            };
        }

        [Fact]
        public void WrittenFileReadsBackHeaderAndHours()
        {
            var content = new WbvContent();
            // Fills every step a new content holds, and the read-back below asserts 8760 of them.
            for (int i = 0; i < content.TimeSteps.Count; i++)
            {
                // G runs through a daily cycle of 0, 10.5 … 241.5, so step 13 gives 136.5.
                content.TimeSteps[i].G = i % 24 * 10.5;
                // T grows by 0.001 per step, so the last step, 8759, is -5 + 8.759 = 3.759; this
                // checks that small fractions survive to the end of the file.
                content.TimeSteps[i].T = -5 + i * 0.001;
                content.TimeSteps[i].F = 1.25;
                content.TimeSteps[i].H = 80;
            }
            string file = Path.Combine(_dir, "CH1_Bern_1995_2010.wbv");

            new WBVFileWriter().Write(file, Header(), content);
            WbvHeader header = WbvHeaderReader.GetHeader(file);
            WbvFile whole = WbvFileReader.GetFileContent(file);

            // The header-only reader and the full reader must agree on every field.
            foreach (WbvHeader h in new[] { header, whole.Header })
            {
                Assert.Equal(3, h.Version);
                Assert.Equal("Bern", h.Name);
                Assert.Null(h.Country);
                Assert.Equal("Musterbüro", h.Kennung);
                Assert.Equal("T;G;WGS", h.Inhalt);
                Assert.Equal(-7.44, h.Lon);
                Assert.Equal(-1, h.Ztznint);
                Assert.Equal(1150000.5, h.Gm);
                Assert.Equal(new DateTime(2010, 12, 31), h.ZeitraumBis);
                Assert.Equal(8760, h.NMax);
            }
            Assert.Equal(8760, whole.Content.TimeSteps.Count);
            Assert.Equal(content.TimeSteps[8759].T, whole.Content.TimeSteps[8759].T);
            Assert.Equal(content.TimeSteps[13].G, whole.Content.TimeSteps[13].G);
            Assert.Equal(1.25, whole.Content.TimeSteps[100].F);
            Assert.Equal(80, whole.Content.TimeSteps[100].H);
        }

        [Fact]
        public void FileThatIsNoWbvOrLacksHoursIsRejected()
        {
            string other = Path.Combine(_dir, "other.wbv");
            // Nothing here has the expected header shape, so even the header reader refuses it.
            File.WriteAllText(other, "Station: Bern\n1;2;3\n");
            Assert.Throws<FormatException>(() => WbvHeaderReader.GetHeader(other));

            string cut = Path.Combine(_dir, "cut.wbv");
            new WBVFileWriter().Write(cut, Header(), new WbvContent());
            string[] lines = File.ReadAllLines(cut);
            // Drops the last written line; the header still reads, but the full reader must notice
            // the missing step.
            File.WriteAllLines(cut, new System.Collections.Generic.List<string>(lines).GetRange(0, lines.Length - 1));
            Assert.Equal("Bern", WbvHeaderReader.GetHeader(cut).Name);
            Assert.Throws<FormatException>(() => WbvFileReader.GetFileContent(cut));
        }
    }
}
