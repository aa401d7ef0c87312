/*
 * Runs small simulation plants and checks single components. The plant tests describe components
 * and connections with the description objects and load them into a SimulationFrameworkManager
 * with start, stop, log interval and minimal step in seconds. Each one logs one port, writes to a
 * temporary results file and reads the logged row back by its component_port name. The other tests
 * build components directly and call non-public methods through reflection to check port typing
 * and the island grid's generator current. The constructor sets the invariant culture, so decimal
 * points in parameter strings and results parse the same everywhere.
 */
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using QuareTix.SimulationElectricalSystems;
using Xunit;

namespace QuareTix.Simulation.Tests
{
    public class ComponentMendTests : IDisposable
    {
        private const string General = "QuareTix.SimulationGeneral";
        /// <summary>
        /// Each test instance gets a unique file, which Dispose removes.
        /// </summary>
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
            // ZeitReihe holds the sample times in seconds and demand holds the value at each time,
            // paired by position.
            plant.ComponentInterfaces.Add(new ComponentDto("Bedarf", "Demand", General)
                .With("ZeitReihe", "0;5000;5100;5200;10000;20000").With("demand", "1;2;3;4;5;6"));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            // Four hours are logged every 3600 s, so the samples at 5000, 5100 and 5200 s all fall
            // within one logging step.
            manager.LoadSystem(plant, new SimulationInfosDto { startTime = 0, stopTime = 4 * 3600, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("Bedarf", "demandOut");
            manager.FilePath = resultFile;

            // The run goes on a task with a 30 s limit, so a run that never ends fails the test
            // instead of hanging it.
            Assert.True(Task.Run(() => manager.StartSimulation()).Wait(TimeSpan.FromSeconds(30)), "the run does not end");

            // Single requires exactly one row with this component_port name. Its first element is
            // the name and the rest are the logged values.
            object[] row = manager.ReturnResults().Single(r => "Bedarf_demandOut".Equals(r[0]));
            // Worked: (1400·1 + 100·2 + 100·3 + 2000·4) / 3600 = 9900 / 3600 ≈ 2.75, the mean from
            // 3600 to 7200 s, which is demand[1].
            double[] demand = row.Skip(1).Select(v => Convert.ToDouble(v, CultureInfo.InvariantCulture)).ToArray();
            // Second hour: 1400 s of 1, 100 s of 2, 100 s of 3 and 2000 s of 4.
            Assert.Equal(9900.0 / 3600, demand[1], 6);
        }

        [Fact]
        public void BatteryPackPassesItsCellsStateOfChargeOn()
        {
            // Cell voltage 3.7 V, pack current 20 A and cell charge 0.5; the pack's own port and
            // parameter names are taken from a pack.
            Batterienpack names = new Batterienpack("Pack", new SimulationInfo(false, false));
            PlantDto plant = new PlantDto();
            plant.ComponentInterfaces.Add(new ComponentDto("Zelle", "KonstanteVorgabe", General).With("()", "3.7"));
            plant.ComponentInterfaces.Add(new ComponentDto("Strom", "KonstanteVorgabe", General).With("()", "20"));
            plant.ComponentInterfaces.Add(new ComponentDto("Ladezustand", "KonstanteVorgabe", General).With("()", "0.5"));
            // Ten cells in series and four in parallel, set under the parameter names read from
            // the helper pack.
            plant.ComponentInterfaces.Add(new ComponentDto("Pack", "Batterienpack", "QuareTix.SimulationElectricalSystems")
                .With(names.BattReihe.Name, "10").With(names.BattParal.Name, "4"));
            plant.ComponentInterfaces.Add(new ComponentDto("Anzeige", "AusgangGleichEingang", General));
            // Each ConnectionDto lists the source component and port first, then the target
            // component and port.
            plant.ConnectionInterfaces.Add(new ConnectionDto("Zelle", "WertOut", "Pack", names.InUbatt.Name));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Strom", "WertOut", "Pack", names.InI.Name));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Ladezustand", "WertOut", "Pack", names.InSOC.Name));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Pack", names.OutSOC.Name, "Anzeige", "WertIn"));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(plant, new SimulationInfosDto { startTime = 0, stopTime = 2 * 3600, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("Anzeige", "WertOut");
            manager.FilePath = resultFile;

            // This run has no time limit, unlike the demand test.
            manager.StartSimulation();

            object[] row = manager.ReturnResults().Single(r => "Anzeige_WertOut".Equals(r[0]));
            // Both logged hours show 0.5, the charge fed into the pack's SOC input.
            Assert.Equal(new[] { 0.5, 0.5 }, row.Skip(1).Select(v => Convert.ToDouble(v, CultureInfo.InvariantCulture)));
        }

        [Fact]
        public void TypedPortRefusesAConnectionOfObjects()
        {
            SimulationInfo info = new SimulationInfo(false, false);
            Batterienpack pack = new Batterienpack("Pack", info);
            // A port typed as object, owned by the pack and in the state-of-charge context.
            Port<object> source = new Port<object>(pack, "Quelle", info, SOCContext.Instance);
            BindingFlags internals = BindingFlags.NonPublic | BindingFlags.Instance;
            // MakeConnection is non-public, so it is reached by reflection; it returns the
            // connection of the object-typed port.
            object connection = typeof(Port<object>).GetMethod("MakeConnection", internals).Invoke(source, null);

            // Reflection wraps whatever SetConnection throws, so the type checked is the inner
            // exception's. A double port must reject a connection coming from an object port.
            TargetInvocationException e = Assert.Throws<TargetInvocationException>(() => typeof(Port<double>).GetMethod("SetConnection", internals).Invoke(pack.InSOC, new[] { connection }));
            Assert.IsType<SimulationFrameworkException>(e.InnerException);
        }

        [Fact]
        public void IslandGeneratorStoppedByPvSurplusRequestsNoCurrent()
        {
            Inselnetz net = new Inselnetz("Insel", new SimulationInfo(false, false));
            net.Igen.SetValueFromString("30");
            net.Imax_AC.SetValueFromString("50");
            // Set_Generator_Ladestrom is non-public and its four arguments are passed by position,
            // so any change to its signature makes Invoke throw.
            MethodInfo request = typeof(Inselnetz).GetMethod("Set_Generator_Ladestrom", BindingFlags.NonPublic | BindingFlags.Instance);

            // Requested by the SOC: the generator charges with Igen.
            net.GenBetrieb.Value = Betriebsart.BETRIEB;
            // With the first argument 0 and the request flag set in BETRIEB mode, the result is
            // Igen, which is 30.
            Assert.Equal(30.0, (double)request.Invoke(net, new object[] { 0.0, true, 0.0, false }));
            // Not requested, with 5 A of surplus: the mode becomes STOP and nothing is drawn.
            net.GenBetrieb.Value = Betriebsart.BETRIEB;
            Assert.Equal(0.0, (double)request.Invoke(net, new object[] { 5.0, false, 0.0, false }));
            Assert.Equal(Betriebsart.STOP, net.GenBetrieb.Value);
        }
    }
}
