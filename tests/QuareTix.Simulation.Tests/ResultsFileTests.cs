/*
 * Each test gets a fresh copy of a small results file, written in the constructor and deleted in
 * Dispose. Tests read it through the manager's static column reader, or through an instance
 * pointed at the file with FilePath.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Xunit;

namespace QuareTix.Simulation.Tests
{
    /// <summary>
    /// Reading a results file laid out as the readers expect it: titles, units, then one line per
    /// logged hour.
    /// </summary>
    public class ResultsFileTests : IDisposable
    {
        private readonly string resultFile = Path.Combine(Path.GetTempPath(), "simtest_" + Guid.NewGuid().ToString("N") + ".dat");

        public ResultsFileTests()
        {
            // There are two columns: time in seconds and Bedarf_faktor, whose unit field after the
            // semicolon is empty.
            File.WriteAllText(resultFile, "_time_s;Bedarf_faktor\ns;\n3600;0.5\n7200;0.75\n");
        }

        public void Dispose()
        {
            if (File.Exists(resultFile)) File.Delete(resultFile);
        }

        [Fact]
        public void UnitlessColumnKeepsItsFirstValue()
        {
            string unit;
            // The column is found by component and result name joined with an underscore, so
            // Bedarf and faktor match the header Bedarf_faktor.
            List<double> factor = SimulationFrameworkManager.GetResultsColumnOfFile<double>(resultFile, "Bedarf", "faktor", out unit);

            Assert.Equal("", unit);
            Assert.Equal(new[] { 0.5, 0.75 }, factor);
        }

        [Fact]
        public void MissingResultGivesNoValuesInsteadOfTheTimeColumn()
        {
            string unit;
            List<double> fromFile = SimulationFrameworkManager.GetResultsColumnOfFile<double>(resultFile, "Bedarf", "leistung", out unit);
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.FilePath = resultFile;
            double[] cached;
            string cachedUnit;
            // The instance method reads the same file through FilePath and must also give empty
            // results for an unknown name.
            manager.ReturnResult("Bedarf", "leistung", out cached, out cachedUnit);

            Assert.Empty(fromFile);
            Assert.Equal("", unit);
            Assert.Empty(cached);
            Assert.Equal("", cachedUnit);
        }

        [Fact]
        public void ResultsFileStillOpenForWritingIsRead()
        {
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.FilePath = resultFile;
            double[] time;

            // A writer that allows only read sharing holds the file open, so the reader must open
            // it while allowing writers, or it would fail.
            using (new FileStream(resultFile, FileMode.Append, FileAccess.Write, FileShare.Read))
            {
                manager.ReturnResultTime(out time);
            }

            // The time column is the first column, read as 3600 and 7200.
            Assert.Equal(new[] { 3600.0, 7200.0 }, time);
        }
    }
}
