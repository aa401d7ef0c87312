/*
 * Builds small simulation plants directly from SimDict component and port labels, runs each
 * through SimulationManager into a temp result file, and checks that file as text. Each test adds
 * components and connects their ports by name. It then loads the plant with SimulationInfos, turns
 * on logging for one output port, sets a no-op progress callback and starts the run, keeping the
 * order LoadSystem, SetLogging, StartSimulation. Dispose deletes the result file if a run created
 * it.
 */
using System;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using QuareTix.PV.Calculation.Simulation;
using Xunit;

namespace QuareTix.PV.Calculation.Tests
{
    /// <summary>A plant named by SimDict labels, as the main program's builders hand it to the manager.</summary>
    public class SimulationLabelTests : IDisposable
    {
        /// <summary>
        /// A fresh GUID per test instance keeps the result files of separate or repeated runs
        /// apart.
        /// </summary>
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
            konstante.AddParameter(SimDict.pn_Wert, "750");
            plant.ComponentInterfaces.Add(konstante);
            plant.ComponentInterfaces.Add(new Component(SimDict.AusgangGleichEingang[0], SimDict.AusgangGleichEingang[1], SimDict.AusgangGleichEingang[2]));
            // Connects port_WertOut of the first component to port_WertIn of the second.
            plant.AddConnection(konstante.Name, SimDict.AusgangGleichEingang[0], SimDict.port_WertOut, SimDict.port_WertIn);

            SimulationManager manager = new SimulationManager(resultFile);
            manager.LoadSystem(plant, new SimulationInfos(3600, 60, 0, 10 * 3600));
            manager.SetLogging(SimDict.AusgangGleichEingang[0], SimDict.port_WertOut);
            manager.OnSimStep = (perMille, day) => { };
            manager.StartSimulation();

            // The result file's separators come from the framework's hidden string table, so it is
            // not parsed here: the logged column and its ten hourly values are looked for as text.
            string text = File.ReadAllText(resultFile);
            Assert.Contains(SimDict.AusgangGleichEingang[0] + "_" + SimDict.port_WertOut, text);
            // Regex counts every occurrence of the digits 750 anywhere in the file, so any other
            // text containing them would change the count.
            Assert.Equal(10, Regex.Matches(text, "750").Count);
        }

        [Fact]
        public void WeatherAndSunPositionWiredByTheBuilderNamesGiveTheHorizontalRadiation()
        {
            // As SimulationFrameworkPlantBuilder.AddMeteoComponentsHorizontal wires them: 500 W/m²
            // from 6 to 18 h, at 50° N.
            Plant plant = new Plant();
            Component meteo = new Component(SimDict.MeteoName[0], SimDict.MeteoName[1], SimDict.MeteoName[2]);
            // Timestamps are h × 3600 across 8760 hours; for example, hour 2 is at 7200.
            meteo.AddParameter(SimDict.pn_ZeitReihe, string.Join(";", Enumerable.Range(0, 8760).Select(h => h * 3600)));
            // h % 24 picks the hour of day: h = 30 gives 6 and so 500, while h = 18 gives 18 and
            // so 0, which makes twelve lit hours per day.
            meteo.AddParameter(SimDict.pn_Einstrahlung, string.Join(";", Enumerable.Range(0, 8760).Select(h => h % 24 >= 6 && h % 24 < 18 ? 500 : 0)));
            meteo.AddParameter(SimDict.pn_Temperatur, string.Join(";", Enumerable.Repeat("293.15", 8760)));
            Component sonne = new Component(SimDict.SonnenStand[0], SimDict.SonnenStand[1], SimDict.SonnenStand[2]);
            // 0.8727 is 50° in radians (50 × π / 180 ≈ 0.87266), and 0.1745 is likewise 10°.
            sonne.AddParameter(SimDict.pn_BreitenGrad, "0.8727");
            sonne.AddParameter(SimDict.pn_LaengenGrad, "0.1745");
            sonne.AddParameter(SimDict.pn_ZeitZone, "1");
            Component horizontal = new Component(SimDict.EHorizontal[0], SimDict.EHorizontal[1], SimDict.EHorizontal[2]);
            horizontal.AddParameter(SimDict.pn_VerlusteSpektrumsAbweichung, "0");
            plant.ComponentInterfaces.Add(meteo);
            plant.ComponentInterfaces.Add(sonne);
            plant.ComponentInterfaces.Add(horizontal);
            plant.AddConnection(meteo.Name, horizontal.Name, SimDict.port_EOut, SimDict.port_Ein);
            plant.AddConnection(sonne.Name, horizontal.Name, SimDict.port_hSonneOut, SimDict.port_hSonneIn);
            plant.AddConnection(sonne.Name, horizontal.Name, SimDict.port_azimutSonneOut, SimDict.port_azimutSonneIn);
            // Besides meteo's port_EOut, the horizontal component receives three ports from sonne.
            plant.AddConnection(sonne.Name, horizontal.Name, SimDict.port_EextratOut, SimDict.port_EextratIn);

            SimulationManager manager = new SimulationManager(resultFile);
            // 48 × 3600 = 172800 covers the two days, each with 12 lit and 12 dark hours, that the
            // count below expects.
            manager.LoadSystem(plant, new SimulationInfos(3600, 60, 0, 48 * 3600));
            manager.SetLogging(horizontal.Name, SimDict.port_strahlungsEnergieOut);
            manager.OnSimStep = (perMille, day) => { };
            manager.StartSimulation();

            // Each lit hour carries 500 W/m² × 3600 s = 1.8 MJ/m², the 24 dark hours nothing.
            string text = File.ReadAllText(resultFile);
            Assert.Contains(horizontal.Name + "_" + SimDict.port_strahlungsEnergieOut, text);
            // As with 750 above, the count would also take in any other 1800000 elsewhere in the
            // file.
            Assert.Equal(24, Regex.Matches(text, "1800000").Count);
        }
    }
}
