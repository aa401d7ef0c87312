using System;
using System.IO;
using System.Text.RegularExpressions;
using QuareTix.PV.Calculation.Simulation;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>A plant named by SimDict labels, as the main program's builders hand it to the manager.</summary>
    public class SimulationLabelTests : IDisposable
    {
        private readonly string resultFile = Path.Combine(Path.GetTempPath(), "labeltest_" + Guid.NewGuid().ToString("N") + ".dat");

        public void Dispose()
        {
            if (File.Exists(resultFile)) File.Delete(resultFile);
        }

        [Fact]
        public void PlantWithSimDictLabelsLoadsAndRuns()
        {
            Plant plant = new Plant();
            Component konstante = new Component(SimDict.KonstanteG[0], SimDict.KonstanteG[1], SimDict.KonstanteG[2]);
            konstante.AddParameter("KonstanteVorgabe_wert", "750");
            plant.ComponentInterfaces.Add(konstante);
            plant.ComponentInterfaces.Add(new Component(SimDict.AusgangGleichEingang[0], SimDict.AusgangGleichEingang[1], SimDict.AusgangGleichEingang[2]));
            plant.AddConnection(konstante.Name, SimDict.AusgangGleichEingang[0], "KonstanteVorgabe_wertOut", "ValueIn");

            SimulationManager manager = new SimulationManager(resultFile);
            manager.LoadSystem(plant, new SimulationInfos(3600, 60, 0, 10 * 3600));
            manager.SetLogging(SimDict.AusgangGleichEingang[0], "ValueOut");
            manager.OnSimStep = (perMille, day) => { };
            manager.StartSimulation();

            // The result file's separators come from the framework's hidden string table, so it is
            // not parsed here: the logged column and its ten hourly values are looked for as text.
            string text = File.ReadAllText(resultFile);
            Assert.Contains(SimDict.AusgangGleichEingang[0] + "_ValueOut", text);
            Assert.Equal(10, Regex.Matches(text, "750").Count);
        }
    }
}
