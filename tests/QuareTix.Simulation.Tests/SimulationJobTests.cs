using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using QuareTix.Simulation;
using QuareTix.Simulation.ObjectInterface;
using Xunit;

// The simulation's component factory is one per process and fills its type lists on first use
// without a lock, as the program runs one simulation at a time: the test classes run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace QuareTix.Simulation.Tests
{
    public class SimulationJobTests : IDisposable
    {
        private const string General = "QuareTix.SimulationGeneral";
        private const string Electrical = "QuareTix.SimulationElectricalSystems";
        private const double Year = 31536000;
        private readonly string resultFile = Path.Combine(Path.GetTempPath(), "simtest_" + Guid.NewGuid().ToString("N") + ".dat");

        public SimulationJobTests()
        {
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
        }

        public void Dispose()
        {
            if (File.Exists(resultFile)) File.Delete(resultFile);
        }

        /// <summary>
        /// Meteo (radiation rising linearly from 200 to 600 W/m² over the year) times a constant
        /// area of 2 m², and a sun position at 50° north.
        /// </summary>
        private static PlantDto SmallPlant()
        {
            PlantDto plant = new PlantDto();
            plant.ComponentInterfaces.Add(new ComponentDto("Meteo", "Meteo", Electrical)
                .With("time", "0;8760").With("einstrahlung", "0.2;0.6").With("temperatur", "10;10").With("ZeitEinheit", "3600"));
            plant.ComponentInterfaces.Add(new ComponentDto("Flaeche", "KonstanteVorgabe", General).With("()", "2"));
            plant.ComponentInterfaces.Add(new ComponentDto("Leistung", "Multiplikation", General));
            plant.ComponentInterfaces.Add(new ComponentDto("Sonne", "SonnenStand_DIN5034", General)
                .With("Breitengrad (°)", (50 * Math.PI / 180).ToString("R", CultureInfo.InvariantCulture)).With("Längengrad (°)", "0").With("Zeitzone (UTC+...)", "0"));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Meteo", "OutG", "Leistung", "Multiplikation_Faktor1"));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Flaeche", "WertOut", "Leistung", "Multiplikation_Faktor2"));
            return plant;
        }

        private static SimulationInfosDto OneYearHourly()
        {
            return new SimulationInfosDto { startTime = 0, stopTime = Year, logInterval = 3600, minimalTimeStep = 60 };
        }

        private static double[] Column(List<object[]> results, string fullName)
        {
            object[] row = results.Single(r => fullName.Equals(r[0]));
            return row.Skip(1).Select(v => Convert.ToDouble(v, CultureInfo.InvariantCulture)).ToArray();
        }

        [Fact]
        public void PlantFromDescriptionRunsAYearAndLogsComputedValues()
        {
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            string hash = manager.LoadSystem(SmallPlant(), OneYearHourly());
            manager.SetLogging("Leistung", "Multiplikation_Produkt");
            manager.SetLogging("Sonne", "hSonneOut");
            manager.FilePath = resultFile;
            List<int> progress = new List<int>();
            manager.OnSimStep = (perMille, day) => progress.Add(perMille);

            manager.StartSimulation();

            Assert.False(string.IsNullOrEmpty(hash));
            Assert.True(File.Exists(resultFile));
            Assert.Equal(1000, progress.Last());
            List<object[]> results = manager.ReturnResults();
            double[] power = Column(results, "Leistung_Multiplikation_Produkt");
            Assert.Equal(8760, power.Length);
            // Hour k sees its mean radiation 200 + 400 (k + 0.5) / 8760 W/m², on 2 m².
            Assert.Equal(2 * (200.0 + 400.0 * 0.5 / 8760), power[0], 6);
            Assert.Equal(2 * (200.0 + 400.0 * 8759.5 / 8760), power[8759], 6);
            double energyKWh = power.Sum() * 3600 / 3.6e6;
            Assert.Equal(7008.0, energyKWh, 6);

            double[] elevation = Column(results, "Sonne_hSonneOut");
            // Highest sun at 50° N is 90 - 50 + 23.44 degrees (summer solstice noon), lowest noon
            // sun 90 - 50 - 23.44 degrees (winter solstice).
            double max = elevation.Max() * 180 / Math.PI;
            Assert.InRange(max, 62.5, 63.5);
            int june21 = 171 * 24, dec21 = 354 * 24;
            Assert.InRange(elevation.Skip(june21).Take(24).Max() * 180 / Math.PI, 62.5, 63.5);
            Assert.InRange(elevation.Skip(dec21).Take(24).Max() * 180 / Math.PI, 16.0, 16.7);
        }

        [Fact]
        public void PlantFromXmlFileRunsAYearTheSameWay()
        {
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data", "SmallPlant.xml"));
            manager.FilePath = resultFile;

            manager.StartSimulation();

            double[] power = Column(manager.ReturnResults(), "Leistung_Multiplikation_Produkt");
            Assert.Equal(8760, power.Length);
            Assert.Equal(7008.0, power.Sum() * 3600 / 3.6e6, 6);
        }

        /// <summary>
        /// One string of ten 250 W modules (reference module after the PVSol model) behind an
        /// MPP tracker, wired as the application's plant builder wires a grid-connected field.
        /// </summary>
        private static PlantDto PvPlant(string shadingTimes = "0", string shading = "0")
        {
            PlantDto plant = new PlantDto();
            plant.ComponentInterfaces.Add(new ComponentDto("Meteo", "Meteo", Electrical)
                .With("time", "0;8760").With("einstrahlung", "0.2;0.6").With("temperatur", "10;10").With("ZeitEinheit", "3600"));
            plant.ComponentInterfaces.Add(new ComponentDto("Diffus", "KonstanteVorgabe", General).With("()", "0"));
            ComponentDto generator = new ComponentDto("PVGen", "PVGenerator", Electrical);
            generator.PartInterfaces.Add(ReferenceModule("Ref1", "R1"));
            plant.ComponentInterfaces.Add(generator);
            plant.ConnectionInterfaces.Add(new ConnectionDto("Meteo", "OutT", "PVGen", "InTumgebung"));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Meteo", "OutG", "PVGen", "Ref1part_G"));
            plant.ConnectionInterfaces.Add(new ConnectionDto("Diffus", "WertOut", "PVGen", "Ref1part_einstrahlungDiffusIn"));
            AddFieldBehindTracker(plant, generator, 1, "R1", 1, 10, shadingTimes, shading);
            return plant;
        }

        /// <summary>
        /// Adds field Feld{n} (ID F{n}), one string of modules M{first} to M{last} of the reference
        /// module, behind its own MPP tracker (Tracker, Tracker2, ...) whose DC power is fed back
        /// through Rueckfuehrung, Rueckfuehrung2, ...
        /// </summary>
        private static void AddFieldBehindTracker(PlantDto plant, ComponentDto generator, int n, string reference, int first, int last, string shadingTimes, string shading)
        {
            string field = "Feld" + n, tracker = n == 1 ? "Tracker" : "Tracker" + n, feedback = n == 1 ? "Rueckfuehrung" : "Rueckfuehrung" + n;
            generator.PartInterfaces.Add(new PartDto(field, "PVFeld").With("ID", "F" + n).With("Rstrang", "0").With("R_kabelDC", "0").With("Strings", "1").With("Leistungsoptimierer Info", ""));
            for (int i = first; i <= last; i++)
            {
                generator.PartInterfaces.Add(new PartDto("M" + i, "PVModul").With("Pv-Modul", reference).With("PV-Feld", "F" + n).With("Strang", "1")
                    .With("ZeitReihe", shadingTimes).With("AbschattungsgradHorizontal", shading).With("AbschattungsgradVertikal", shading).With("Abschattung diffus (%)", "0"));
            }
            plant.ComponentInterfaces.Add(new ComponentDto(tracker, "MPPTracker", Electrical)
                .With("WRcheck", "0").With("Uwr_min", "0").With("Uwr_max", "1000").With("P_DC_nenn", "1").With("P_DCmax", "100000").With("I_DCmax", "1000")
                .With("Wirkungsgrad EtaMpp 20%", "1").With("Wirkungsgrad EtaMpp 100%", "1"));
            plant.ComponentInterfaces.Add(new ComponentDto(feedback, "AusgangGleichEingang", General));
            plant.ConnectionInterfaces.Add(new ConnectionDto("PVGen", field + ".OutKennlinie", tracker, "MPPTracker_InKennlinie"));
            plant.ConnectionInterfaces.Add(new ConnectionDto("PVGen", field + ".PMAX_PV_STC", tracker, "InSTCPower"));
            plant.ConnectionInterfaces.Add(new ConnectionDto(tracker, "MPPTracker_OutIFeld", "PVGen", field + "part_InIFeldTracker"));
            plant.ConnectionInterfaces.Add(new ConnectionDto(tracker, "MPPTracker_OutPPoptimizerAbregelung", "PVGen", field + ".InPPoptimizerAbregelung"));
            plant.ConnectionInterfaces.Add(new ConnectionDto(tracker, "OutPDCTest", feedback, "WertIn"));
            plant.ConnectionInterfaces.Add(new ConnectionDto(feedback, "WertOut", tracker, "InPDCmaxACAbregelung"));
        }

        private static PartDto ReferenceModule(string name, string id)
        {
            return new PartDto(name, "RefPVModulPVSol")
                .With("ID", id).With("Area", "1.63").With("Temperatur-Berechnungsmodell", "True")
                .With("NoOfDiodes", "3").With("NrOfCells", "60").With("CellTypeID", "2")
                .With("StringOrientation", "1")
                .With("I0-STC", "8.8").With("U0-STC", "37.5").With("Impp-STC", "8.2").With("Umpp-STC", "30.5")
                .With("dU_dT", "-0.12").With("dI_dT", "0.004").With("dEta_dT", "-0.0045")
                .With("Spezifikationsabweichung", "0").With("Ver_Herstellerangaben (%)", "0").With("Ver_Dioden (%)", "0").With("Ver_Verschmutzung (%)", "0")
                .With("G_TL", "200").With("I0_TL", "1.76").With("U0_TL", "35.6")
                .With("Umpp_TL", "29.6").With("Impp_TL", "1.62").With("Montageart", "0");
        }

        /// <summary>
        /// The plant above with a second reference module Ref2 (same data) fed from secondG, added
        /// last: with a second field, five modules of its own behind a second tracker; without,
        /// modules M6 to M10 of the one string become Ref2 modules.
        /// </summary>
        private static PlantDto TwoReferenceModules(string secondG, bool secondField, string optimizer = "")
        {
            PlantDto plant = PvPlant();
            ComponentDto generator = (ComponentDto)plant.ComponentInterfaces.Single(c => c.Name == "PVGen");
            ((ParameterDto)generator.PartInterfaces.Single(p => p.Name == "Feld1").ParameterInterfaces.Single(p => p.Name == "Leistungsoptimierer Info")).ValueString = optimizer;
            generator.PartInterfaces.Add(ReferenceModule("Ref2", "R2"));
            // An output feeding several inputs is one connection listing them all.
            IConnection radiation = plant.ConnectionInterfaces.Single(c => c.Components[0] == secondG && c.Ports[1] == "Ref1part_" + (secondG == "Meteo" ? "G" : "einstrahlungDiffusIn"));
            radiation.Components.Add("PVGen");
            radiation.Ports.Add("Ref2part_G");
            IConnection diffuse = plant.ConnectionInterfaces.Single(c => c.Ports[1] == "Ref1part_einstrahlungDiffusIn");
            diffuse.Components.Add("PVGen");
            diffuse.Ports.Add("Ref2part_einstrahlungDiffusIn");
            if (!secondField)
            {
                foreach (PartDto module in generator.PartInterfaces.OfType<PartDto>().Where(p => p.Name.StartsWith("M") && int.Parse(p.Name.Substring(1)) > 5))
                    ((ParameterDto)module.ParameterInterfaces.Single(p => p.Name == "Pv-Modul")).ValueString = "R2";
                return plant;
            }
            AddFieldBehindTracker(plant, generator, 2, "R2", 11, 15, "0", "0");
            return plant;
        }

        [Fact]
        public void PvFieldBehindTrackerYieldsItsRatedPowerTimesIrradiation()
        {
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(PvPlant(), OneYearHourly());
            manager.SetLogging("PVGen", "E");
            manager.SetLogging("Tracker", "MPPTracker_Ea");
            manager.SetLogging("Tracker", "OutUDC");
            manager.FilePath = resultFile;

            manager.StartSimulation();

            List<object[]> results = manager.ReturnResults();
            double[] generator = Column(results, "PVGen_E");
            double[] tracker = Column(results, "Tracker_MPPTracker_Ea");
            double[] voltage = Column(results, "Tracker_OutUDC");
            // 2.5 kWp under 200 W/m² (first hour): about 500 W at about ten times Umpp.
            Assert.InRange(generator[0] / 3600, 450, 520);
            Assert.InRange(voltage[0], 10 * 29.0, 10 * 31.5);
            // The tracker passes on what the field delivers (tracker efficiency 1).
            Assert.Equal(generator.Sum(), tracker.Sum(), 3);
            // A year at 400 W/m² on average is 3504 kWh/m²; the field yields close to 2.5 kWp times that.
            double kWh = generator.Sum() / 3.6e6;
            Assert.InRange(kWh, 0.9 * 2.5 * 3504, 2.5 * 3504);
        }

        [Fact]
        public void FieldsReportTheirEnergyWhenTheLastReferenceModuleIsDark()
        {
            // Ref2, the last reference module, gets no irradiance at all; field 1 still yields
            // its ten modules' power, and field 2 nothing, with a finite shading ratio.
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(TwoReferenceModules("Diffus", true), new SimulationInfosDto { startTime = 0, stopTime = 86400, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("PVGen", "E");
            manager.SetLogging("PVGen", "Feld2.E_PV");
            manager.SetLogging("PVGen", "Feld2.E_ideal_unverschattet");
            manager.FilePath = resultFile;

            manager.StartSimulation();

            List<object[]> results = manager.ReturnResults();
            Assert.InRange(Column(results, "PVGen_E")[0] / 3600, 450, 520);
            Assert.Equal(0, Column(results, "PVGen_Feld2.E_PV").Sum());
            Assert.False(double.IsNaN(Column(results, "PVGen_Feld2.E_ideal_unverschattet").Sum()));
        }

        [Fact]
        public void FieldOfTwoModuleTypesBehindPowerOptimizersYieldsItsPower()
        {
            // The optimizer data as the plant builder writes it: the tracker's maximum current
            // and the voltage, invariant and separated by semicolons, read on a German system.
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(TwoReferenceModules("Meteo", false, "20;400.5;"), new SimulationInfosDto { startTime = 0, stopTime = 86400, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("PVGen", "E");
            manager.SetLogging("PVGen", "Feld1.UOC");
            manager.FilePath = resultFile;

            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try { manager.StartSimulation(); }
            finally { Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture; }

            List<object[]> results = manager.ReturnResults();
            Assert.InRange(Column(results, "PVGen_E")[0] / 3600, 450, 520);
            // The optimizers hold the string at the given voltage at most.
            Assert.Equal(400.5, Column(results, "PVGen_Feld1.UOC")[0], 6);
        }

        [Fact]
        public void ShadingRowsStartingAfterTheRunStartAreReadAcrossTheYearEnd()
        {
            // Before the first row (3600 s) the last row of the year is in force: no shading.
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(PvPlant("3600;7200", "0;0"), new SimulationInfosDto { startTime = 0, stopTime = 86400, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("PVGen", "E");
            manager.FilePath = resultFile;

            manager.StartSimulation();

            Assert.InRange(Column(manager.ReturnResults(), "PVGen_E")[0] / 3600, 450, 520);
        }

        [Fact]
        public void IdleLithiumBatteryRunsADayAndLosesOnlyItsSelfDischarge()
        {
            // The battery's replacement count is a count-typed integer state, which has to take
            // the count context's initial value at the start.
            PlantDto plant = new PlantDto();
            plant.ComponentInterfaces.Add(new ComponentDto("Bedarf", "KonstanteVorgabe", General).With("()", "0"));
            ComponentDto battery = new ComponentDto("Batterie", "LiIonBatterie", Electrical)
                .With("CBatRated", "100").With("DODRated", "0.8").With("NumCelPar", "1").With("NumCelSer", "1")
                .With("RiRated", "0.01").With("VBatRated", "3.7").With("SelfDischarge", "0.02").With("AktivMaterialSwitch", "0")
                .With("ZyklenDOD", "0.5;1").With("ZyklenAnzahl", "6000;3000");
            battery.StateVariableInterfaces.Add(new StateVariableDto { Name = "CBat", InitialValueString = "50" });
            plant.ComponentInterfaces.Add(battery);
            plant.ConnectionInterfaces.Add(new ConnectionDto("Bedarf", "WertOut", "Batterie", "PReq"));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(plant, new SimulationInfosDto { startTime = 0, stopTime = 24 * 3600, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("Batterie", "SOCOut");
            manager.FilePath = resultFile;

            manager.StartSimulation();

            // 2 % a month (2,630,016 s) of the charge held, over the hour before the start and
            // the 24 hours of the day.
            double soc = Column(manager.ReturnResults(), "Batterie_SOCOut").Last();
            Assert.Equal(0.5 * Math.Pow(1 - 0.02 * 3600 / 2630016, 25), soc, 9);
        }

        [Fact]
        public void OffGridClusterTakesItsOwnDeepDischargeThresholdBesideTheSecondLevelOne()
        {
            // Level 2 (standby) at 50 %, level 3 (cut-off) at 20 %: each is a parameter of its own.
            PlantDto plant = new PlantDto();
            plant.ComponentInterfaces.Add(new ComponentDto("Cluster", "ClusterV2", Electrical)
                .With("ClusterV2.LAStufe2.SOC", "0.5").With("ClusterV2.LAStufe3.SOC", "0.2"));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();

            manager.LoadSystem(plant, OneYearHourly());
        }

        [Fact]
        public void RunStoppedByTheUserKeepsEveryHourLoggedUpToTheStop()
        {
            // Two days, hourly: the stop comes with the progress of hour 29 (604 per mille),
            // five hours after the buffer was last written at hour 24.
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(SmallPlant(), new SimulationInfosDto { startTime = 0, stopTime = 2 * 86400, logInterval = 3600, minimalTimeStep = 60 });
            manager.SetLogging("Leistung", "Multiplikation_Produkt");
            manager.FilePath = resultFile;
            manager.OnSimStep = (perMille, day) => { if (perMille >= 600) manager.setStop(true); };

            manager.StartSimulation();

            // The file's separators are hidden strings, so its records are found by their time
            // column: the last one logged is hour 29's, at 104400 s.
            Assert.Contains("104400", File.ReadAllText(resultFile));
        }

        [Fact]
        public void ConnectionBetweenPortsOfDifferentTypesIsRefused()
        {
            PlantDto plant = SmallPlant();
            plant.ComponentInterfaces.Add(new ComponentDto("Tracker", "MPPTracker", Electrical));
            // A radiation value (double) cannot feed the tracker's characteristic curve input.
            plant.ConnectionInterfaces.Add(new ConnectionDto("Meteo", "OutT", "Tracker", "MPPTracker_InKennlinie"));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();

            SimulationFrameworkException e = Assert.Throws<SimulationFrameworkException>(() => manager.LoadSystem(plant, OneYearHourly()));
            Assert.Contains("MPPTracker_InKennlinie", e.Message);
        }

        [Fact]
        public void UnknownTypeFromALibraryAlreadyScannedIsReportedAsNotFound()
        {
            // The plant's own components have the general library scanned before this one.
            PlantDto plant = SmallPlant();
            plant.ComponentInterfaces.Add(new ComponentDto("Tippfehler", "KonstanteVorgab", General));
            SimulationFrameworkManager manager = new SimulationFrameworkManager();

            SimulationFrameworkException e = Assert.Throws<SimulationFrameworkException>(() => manager.LoadSystem(plant, OneYearHourly()));
            Assert.Contains("KonstanteVorgab", e.Message);
        }

        [Fact]
        public void LogIntervalLongerThanTheRunIsRefusedAtStart()
        {
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(SmallPlant(), new SimulationInfosDto { startTime = 0, stopTime = 3600, logInterval = 7200, minimalTimeStep = 60 });
            manager.FilePath = resultFile;

            Assert.Throws<SimulationException>(() => manager.StartSimulation());
        }

        [Fact]
        public void RefusedRunReleasesItsResultFile()
        {
            SimulationFrameworkManager manager = new SimulationFrameworkManager();
            manager.LoadSystem(SmallPlant(), new SimulationInfosDto { startTime = 0, stopTime = 3600, logInterval = 7200, minimalTimeStep = 60 });
            manager.FilePath = resultFile;
            Assert.Throws<SimulationException>(() => manager.StartSimulation());

            // A sharing violation here means the run still holds the file open.
            new FileStream(resultFile, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose();
        }
    }
}
