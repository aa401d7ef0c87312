using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Xunit;

namespace QuareTix.Simulation.Tests
{
    public class ComponentMendTests : IDisposable
    {
        private const string General = "QuareTix.SimulationGeneral";
        private readonly string resultFile = Path.Combine(Path.GetTempPath(), "simtest_" + Guid.NewGuid().ToString("N") + ".dat");

        public ComponentMendTests()
        {
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        }

        public void Dispose()
        {
            if (File.Exists(resultFile)) File.Delete(resultFile);
        }

        [Fact]
        public void DemandWithCloseSeriesPointsInsideAnHourRunsThrough()
        {
            // Points at 5000, 5100 and 5200 s all fall into the second hour, which starts inside
            // the first interval.
            PlantDto plant = new PlantDto();
            plant.ComponentInterfaces.Add(new ComponentDto("Bedarf", "Demand", General)
                .With("ZeitReihe", "0;5000;5100;5200;10000;20000").With("demand", "1;2;3;4;5;6"));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(plant, new SimulationInfosDto { startTime = 0, stopTime = 4 * 3600, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("Bedarf", "demandOut");
            manager.FilePath = resultFile;

            Assert.True(Task.Run(() => manager.StartSimulation()).Wait(TimeSpan.FromSeconds(30)), "the run does not end");

            object[] row = manager.ReturnResults().Single(r => "Bedarf_demandOut".Equals(r[0]));
            double[] demand = row.Skip(1).Select(v => Convert.ToDouble(v, CultureInfo.InvariantCulture)).ToArray();
            // Second hour: 1400 s of 1, 100 s of 2, 100 s of 3 and 2000 s of 4.
            Assert.Equal(9900.0 / 3600, demand[1], 6);
        }
    }
}
