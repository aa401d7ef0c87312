using System;
using System.IO;
using System.Linq;
using System.Reflection;
using Xunit;

namespace QuareTix.PV.Main.Simulation.Tests
{
    /// <summary>
    /// The tariff calculation that every simulation of a project ends with (SimulationController.CalculateTariffs),
    /// run twice on the same project, in an application domain based in a copy of the exe's folder.
    /// </summary>
    [Collection("ProgramState")]
    public class TariffRecalculationTests
    {
        private static string ExeDir => typeof(TariffRecalculationTests).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>()
            .First(a => a.Key == "MainExeDir").Value;

        [Fact]
        public void CalculatingAgainKeepsTheCalculationSpan()
        {
            var dir = Path.Combine(Path.GetTempPath(), "qtpv-tariff-" + Guid.NewGuid().ToString("N"));
            foreach (var file in Directory.GetFiles(ExeDir, "*", SearchOption.AllDirectories))
            {
                var target = Path.Combine(dir, file.Substring(ExeDir.Length).TrimStart('/', '\\'));
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            var domain = AppDomain.CreateDomain("tariff", null, new AppDomainSetup
            {
                ApplicationBase = dir,
                ConfigurationFile = Path.Combine(dir, "QuareTixPV.exe.config")
            });
            try
            {
                var runnerFile = Path.Combine(dir, Path.GetFileName(typeof(TariffRecalculationRunner).Assembly.Location));
                File.Copy(typeof(TariffRecalculationRunner).Assembly.Location, runnerFile, true);
                var runner = (TariffRecalculationRunner)domain.CreateInstanceFromAndUnwrap(runnerFile, typeof(TariffRecalculationRunner).FullName);

                var months = runner.MonthsOfTwoCalculations();

                Assert.True(months.Item3 == null, months.Item3);
                // The second calculation reads the validity lists the first one padded: the span stays.
                Assert.Equal(months.Item1, months.Item2);
            }
            finally
            {
                AppDomain.Unload(domain);
                try { Directory.Delete(dir, true); } catch (IOException) { }
            }
        }
    }

    public class TariffRecalculationRunner : MarshalByRefObject
    {
        /// <summary>The months of the monthly incentives after a first and a second calculation.</summary>
        public Tuple<int, int, string> MonthsOfTwoCalculations()
        {
            var runner = new SimulationRunner();
            var first = runner.CalculateTariffs();
            int firstMonths = ModelClass.Instance.EconomyModel.MonatlicheVerguetung.Count;
            var second = runner.CalculateTariffs();
            return Tuple.Create(firstMonths, ModelClass.Instance.EconomyModel.MonatlicheVerguetung.Count, first.Error ?? second.Error);
        }
    }
}
