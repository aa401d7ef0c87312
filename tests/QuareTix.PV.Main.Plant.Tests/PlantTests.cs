/*
 * Runs main-program jobs in a throwaway application domain: string voltage limits, an inverter
 * without strings, string cable loss, circuit plan export, a meter legend label, off-grid cluster
 * configuration, roof-mode module count and horizon file reading. Each test copies the program
 * folder to a temp folder, loads PlantRunner from the copy, and calls one runner method through a
 * cross-domain proxy. It then unloads the domain and deletes the copy. Each runner method first
 * calls Start, then sets its own products on the model, and returns a serializable result. Most
 * results also carry any caught exception as text in Error. Because every job gets a new domain,
 * static program state such as ModelClass.Instance starts fresh for each test.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using QuareTix.Common.CAD;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Plan;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Units;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Main.Plant.Tests
{
    /// <summary>
    /// Wiring limits, cable losses, circuit plan export and the off-grid cluster configuration of
    /// the main program, each run in an application domain based in a copy of the exe's folder
    /// after the settings part of the start, on the program's plain model (ModelClass.Instance, as
    /// NewProject creates it before the template): the template's default module stops
    /// ModelClass.NewProject on the hidden strings (README, What stays out), so each job puts in the
    /// products it needs itself.
    /// </summary>
    [Collection("ProgramState")]
    public class PlantTests
    {
        /// <summary>
        /// Read from an assembly metadata attribute keyed MainExeDir on the test assembly; First
        /// throws when it is absent, so every test fails before copying anything.
        /// </summary>
        private static string ExeDir => typeof(PlantTests).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>()
            .First(a => a.Key == "MainExeDir").Value;

        /// <summary>
        /// The job runs against a proxy, so its result T has to cross back out of the domain; the
        /// result classes below are serializable for that reason, as are string and int[].
        /// </summary>
        private static T InProgramDomain<T>(Func<PlantRunner, T> job)
        {
            // A new GUID folder per call keeps repeated or parallel runs from sharing or
            // overwriting a copy.
            var dir = Path.Combine(Path.GetTempPath(), "qtpv-plant-" + Guid.NewGuid().ToString("N"));
            foreach (var file in Directory.GetFiles(ExeDir, "*", SearchOption.AllDirectories))
            {
                // Cutting the ExeDir prefix leaves a relative path; the leading separator is
                // trimmed because Path.Combine returns a rooted second argument unchanged, which
                // would point back into the exe folder.
                var target = Path.Combine(dir, file.Substring(ExeDir.Length).TrimStart('/', '\\'));
                // Created per file so that nested subfolders exist before the copy; an existing
                // folder is left as it is.
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            // The runner is loaded from the exe's folder too, so that the program's assembly is the one there.
            var runnerDll = Path.Combine(dir, Path.GetFileName(typeof(PlantRunner).Assembly.Location));
            // Overwrite is allowed because the runner assembly may already be in the copied exe
            // folder.
            File.Copy(typeof(PlantRunner).Assembly.Location, runnerDll, true);
            // ApplicationBase makes the domain resolve assemblies from the copy, and
            // ConfigurationFile gives it the program's exe.config instead of the test host's.
            var domain = AppDomain.CreateDomain("plant", null, new AppDomainSetup
            {
                ApplicationBase = dir,
                ConfigurationFile = Path.Combine(dir, "QuareTixPV.exe.config")
            });
            try
            {
                // PlantRunner derives from MarshalByRefObject, so this yields a proxy and every
                // call on it executes inside the new domain.
                var runner = (PlantRunner)domain.CreateInstanceFromAndUnwrap(runnerDll, typeof(PlantRunner).FullName);
                return job(runner);
            }
            finally
            {
                // Unloading comes first because assemblies loaded by the domain can hold their
                // files open; a failed delete is swallowed so it cannot replace the job's result,
                // and the folder then remains in temp.
                AppDomain.Unload(domain);
                try { Directory.Delete(dir, true); } catch (IOException) { }
            }
        }

        [Fact]
        public void StringsAreCheckedAgainstTheInvertersMaximumInputVoltage()
        {
            var run = InProgramDomain(r => r.CheckStrings());

            // The message carries the full exception text from the other domain when the job
            // failed.
            Assert.True(run.Error == null, run.Error);
            // 40 V open-circuit voltage rises in the cold to about 44 V: 10 in series stay below
            // the inverter's 600 V, 20 in series (about 890 V) exceed it.
            Assert.True(run.TenInSeriesValid);
            Assert.False(run.TwentyInSeriesValid);
            // 600 V over about 44 V per module is about 13.6, so the range 10 to 14 holds whatever
            // rounding the limit uses.
            Assert.InRange(run.AbsMaxInReihe, 10, 14);
        }

        [Fact]
        public void InverterWithoutStringsIsReportedBelowItsMinimumPower()
        {
            var run = InProgramDomain(r => r.CheckInverterWithoutStrings());

            Assert.True(run.Error == null, run.Error);
            // No module area is wired, so the power is compared in kW: 0 kW is below the minimum.
            Assert.Single(run.Messages);
            // The message writes the power with no space before the unit.
            Assert.Contains("0kW", run.Messages[0]);
        }

        [Fact]
        public void StringCableLossIsCurrentSquaredTimesResistancePerString()
        {
            var run = InProgramDomain(r => r.StringCableLoss());

            Assert.True(run.Error == null, run.Error);
            // 30 m of 4 mm² copper: 30 / (4 · 57.14) = 0.13125 Ω; 2 strings of 8 A: 0.13125 · 2 · 64.
            Assert.Equal(0.13125, run.Resistance, 5);
            // 0.13125 Ω · 2 strings · 8 A squared (64) = 16.8 W; the share is then 16.8 / 5000 =
            // 0.00336.
            Assert.Equal(16.8, run.LossWatt, 3);
            // 20 modules of 250 W give 5000 W.
            Assert.Equal(16.8 / 5000.0, run.LossShare, 6);
        }

        [Fact]
        public void CircuitPlanIsExportedToDxfAndBitmapAndReadBack()
        {
            var run = InProgramDomain(r => r.ExportPlan());

            Assert.True(run.Error == null, run.Error);
            Assert.True(run.DxfEntityCount > 0);
            // INSERT entities are block references and TEXT entities are single-line texts in DXF.
            Assert.Contains("INSERT", run.DxfEntityTypes);
            Assert.Contains("TEXT", run.DxfEntityTypes);
            Assert.Equal(1680, run.BitmapWidth);
            Assert.Equal(1188, run.BitmapHeight);
        }

        [Fact]
        public void TwoWayMeterTakesItsLegendNumber()
        {
            var run = InProgramDomain(r => r.LabelTwoWayMeter());

            // The job succeeds when setting the legend text throws nothing; there is no value to
            // check.
            Assert.True(run.Error == null, run.Error);
        }

        [Fact]
        public void ClusterConfigurationFromTheDialogReplacesTheClusters()
        {
            var run = InProgramDomain(r => r.ConfigureClusters());

            Assert.True(run.Error == null, run.Error);
            // One dialog row used twice: two clusters of 2 inverters and 3 strings of 4 batteries.
            Assert.Equal(2, run.ClusterCount);
            // Each cluster holds 2 inverters and 12 batteries, which is 4 in series times 3
            // strings.
            Assert.All(run.InverterCounts, n => Assert.Equal(2, n));
            Assert.All(run.BatteryCounts, n => Assert.Equal(12, n));
            Assert.All(run.BatteriesInSeries, n => Assert.Equal(4, n));
            Assert.All(run.InverterNames, n => Assert.Equal("BWR test", n));
            // Two distinct names for two clusters means each cluster from the repeated row got its
            // own name.
            Assert.Equal(2, run.DistinctNames);
            // A copy keeps counts and inverter but gets the next name.
            Assert.Equal(12, run.CopyBatteryCount);
            Assert.Equal("BWR test", run.CopyInverterName);
            // Names was taken before the copy, so this shows the copy's name differs from every
            // existing cluster name.
            Assert.DoesNotContain(run.CopyName, run.Names);
        }

        [Fact]
        public void AreaInRoofModeWithoutAllocationFieldsHasNoModules()
        {
            // The count crosses back as text; on failure the exception text comes back instead and
            // shows in the failed comparison.
            Assert.Equal("0", InProgramDomain(r => r.ModulesOfAreaInRoofMode()));
        }

        [Fact]
        public void HorizonFileWithByteOrderMarkAndARepeatedAngleLoadsEveryAngle()
        {
            // File angles are shifted by 180 degrees.
            Assert.Equal(new[] { 180, 185 }, InProgramDomain(r => r.ReadHorizon("5 10", "0 10", "0 12")));
        }
    }

    /// <summary>
    /// Returned by value from the program domain; Error stays null when the job ran through.
    /// </summary>
    [Serializable]
    public class StringCheckRun
    {
        public string Error;
        public bool TenInSeriesValid;
        public bool TwentyInSeriesValid;
        /// <summary>
        /// The largest series count the limits allow, as computed by MppGrenzen.
        /// </summary>
        public int AbsMaxInReihe;
    }

    [Serializable]
    public class InverterCheckRun
    {
        public string Error;
        /// <summary>
        /// Initialised so a job that fails before the check still returns an empty list rather than
        /// null.
        /// </summary>
        public List<string> Messages = new List<string>();
    }

    [Serializable]
    public class CableLossRun
    {
        public string Error;
        public double Resistance;
        public double LossWatt;
        public double LossShare;
    }

    [Serializable]
    public class PlanRun
    {
        public string Error;
        public int DxfEntityCount;
        public List<string> DxfEntityTypes = new List<string>();
        public int BitmapWidth;
        public int BitmapHeight;
    }

    [Serializable]
    public class ClusterRun
    {
        public string Error;
        public int ClusterCount;
        public List<int> InverterCounts = new List<int>();
        public List<int> BatteryCounts = new List<int>();
        public List<int> BatteriesInSeries = new List<int>();
        public List<string> InverterNames = new List<string>();
        public List<string> Names = new List<string>();
        public int DistinctNames;
        public int CopyBatteryCount;
        public string CopyInverterName;
        public string CopyName;
    }

    /// <summary>
    /// Lives in the program domain; the test domain holds only a proxy, and each public method is
    /// one job that returns plain data.
    /// </summary>
    public class PlantRunner : MarshalByRefObject
    {
        /// <summary>The settings part of the start (Program.Main), databases included.</summary>
        private static void Start()
        {
            // Invariant culture keeps number formatting and parsing inside the job independent of
            // the machine's culture.
            Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
            var config = new ConfigController();
            config.SetProgramValues();
            config.SetConfigValues();
            // The regional template setting is only derived from the culture when the ini file has
            // not initialised it yet.
            if (!IniObj.Instance.ProjectNew.IsInitialised)
            {
                IniObj.Instance.ProjectNew.InitialiseRegionalTemplateSettingByCulture();
            }
            config.SetDefaultTemplatePath();
            UnitConvert.Repository = new UnitConverterRepository(ConfigInfo.UnitConverterData);
            UnitSystems.CurrentSystemId = IniObj.Instance.UserUnitSystem;
            // The database is initialised last, after the configuration and unit steps above.
            DbInitializer.GetInstance().InitializeDB();
        }

        public StringCheckRun CheckStrings()
        {
            var run = new StringCheckRun();
            try
            {
                Start();
                // The first module area of the model as the fresh domain creates it.
                var area = ModelClass.Instance.PVModule.Modulfelder[0];
                area.Modul = new Products_PVModule
                {
                    ID = Guid.NewGuid(),
                    Name = "Test module",
                    OpenCircuitVoltage = 40,
                    MPP_Voltage = 32,
                    MPP_Current = 7.8,
                    ShortCircuitCurrent = 8.3,
                    VoltageCoefficient = -130,
                    MaxSysVoltage = 1000,
                    SpecifiedOutputPower = 250,
                    IncreaseU0 = 0
                };
                // The inverter's 600 V DC maximum is the limit the series check compares the cold
                // open-circuit voltage against.
                var dto = new MppGrenzenDTO
                {
                    Modul = area.Modul,
                    Area = area,
                    Inverter = new InverterWrapper(new Products_PVInvGridConn { ID = Guid.NewGuid(), Name = "Test inverter", MaxInputVoltageDC = 600 }),
                    MppWrapper = new MppWrapper { UmppMin = 100, UmppMax = 1000, MaxPower = 10, MaxCurrent = 30 }
                };
                var grenzen = new MppGrenzen(dto);
                var tracker = new MPPTracker(1, 10, area.ModulfeldId, Guid.NewGuid());
                var validation = new ValidationMppTracker(tracker, null, grenzen);

                // Without an argument the check uses the tracker's own series count; the second
                // call checks 20 in series.
                run.TenInSeriesValid = validation.AbsMaxReiheValid();
                run.TwentyInSeriesValid = validation.AbsMaxReiheValid(20);
                run.AbsMaxInReihe = grenzen.AbsMaxInReihe;
            }
            catch (Exception ex)
            {
                // Only the text crosses the domain boundary, so a non-serializable exception
                // cannot break the return.
                run.Error = ex.ToString();
            }
            return run;
        }

        /// <summary>The limit messages of a 5 kW inverter on the wiring page before any string is wired to it.</summary>
        public InverterCheckRun CheckInverterWithoutStrings()
        {
            var run = new InverterCheckRun();
            try
            {
                Start();
                var wr = new WrObj
                {
                    Inverter = new InverterWrapper(new Products_PVInvGridConn { ID = Guid.NewGuid(), Name = "Test inverter", MaxInputVoltageDC = 600, AC_PowerRating = 5 })
                };
                // The new inverter has no connected module areas, so this list is empty and the
                // check sees no wired power.
                var areas = ModelClass.Instance.PVModule.Modulfelder.AreaList(wr.ConnectedModulAreaIDs);
                run.Messages = new ValidationWr(wr, areas).ErrorStrings;
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        public CableLossRun StringCableLoss()
        {
            var run = new CableLossRun();
            try
            {
                Start();
                // Two strings of 10 modules give the 20 modules of 250 W that the loss share is
                // measured against; material 0 is the copper the expected resistance assumes.
                var cable = new MppKabel { StringKabelMaterial = 0, MppTracker = new MPPTracker(2, 10, Guid.NewGuid(), Guid.NewGuid()) };
                cable.KabellaengeString.Value = 30;
                cable.QuerschnittString.Value = 4;
                // The controller reads the string current (8 A) and power from the cable set as
                // AktMppKabel, not from its constructor argument.
                var controller = new KabelController(new KabelToCalculate())
                {
                    AktMppKabel = new EinStringKabelToCalculate(cable) { StromImMpp = 8, SpannungImMpp = 32, Nennleistung = 0.25 }
                };

                // Resistance depends only on the cable's length, cross-section and material; loss
                // and share go through the controller.
                run.Resistance = cable.GetWiderstandStrang();
                run.LossWatt = controller.GetVerlustPStrang();
                run.LossShare = controller.GetLeitungsVerlustStrang();
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        public PlanRun ExportPlan()
        {
            var run = new PlanRun();
            // Random temp names keep runs apart; both files are removed in the finally block.
            var dxf = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".dxf");
            var bmp = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".bmp");
            try
            {
                Start();
                ModelClass.Instance.PVModule.Modulfelder[0].Modul = new Products_PVModule
                {
                    ID = Guid.NewGuid(), Name = "Test module", OpenCircuitVoltage = 40, MPP_Voltage = 32, MPP_Current = 7.8,
                    ShortCircuitCurrent = 8.3, VoltageCoefficient = -130, MaxSysVoltage = 1000, SpecifiedOutputPower = 250
                };
                // Sets the inverter of the first inverter in the first wiring group, which the
                // plan draws.
                ModelClass.Instance.InverterData.Verschaltungen[0][0].Inverter =
                    new InverterWrapper(new Products_PVInvGridConn { ID = Guid.NewGuid(), Name = "Test inverter", MaxInputVoltageDC = 600 });
                var project = ModelClass.Instance.ProjectData;
                // The line feed splits the address into two lines on the plan.
                project.AnlagenStandort.Anschrift.Value = "Main street 1\nWattens";
                project.KundenAdresse.Anschrift.Value = "Side street 2\nWattens";
                project.Projekttitel.Value = "Roof south";
                // Without the legend: its module line reads the module's field units from
                // AlsavexProduct3Attribute, whose field lists are hidden strings (README, What stays out).
                var presenter = new PlanPresenter { MitLegende = false, MitZeichungsrahmen = true, PlanAusfuehrung = PlanArt.Schaltplan };
                presenter.ExportToDxf(dxf);
                presenter.ExportToBitmap(bmp);

                var form = new DxfRaederForm();
                // The reader is used late-bound; its entity list is indexed from 1, hence the loop
                // from 1 to Count.
                dynamic reader = form.DxfReader;
                reader.FileName = dxf;
                dynamic entities = reader.Entities;
                run.DxfEntityCount = (int)entities.Count();
                for (var i = 1; i <= run.DxfEntityCount; i++)
                {
                    run.DxfEntityTypes.Add((string)entities.Item(i).EntityType);
                }
                // Disposing the image releases the bitmap file before the finally block deletes
                // it.
                using (var image = Image.FromFile(bmp))
                {
                    run.BitmapWidth = image.Width;
                    run.BitmapHeight = image.Height;
                }
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            finally
            {
                // Deleting a file that was never written throws nothing; if the first delete
                // throws an IOException, the second is skipped.
                try { File.Delete(dxf); File.Delete(bmp); } catch (IOException) { }
            }
            return run;
        }

        public PlanRun LabelTwoWayMeter()
        {
            var run = new PlanRun();
            try
            {
                Start();
                // As the legend numbers the blocks of the plan (PlanLegende.FillLegendenTexte).
                new BlockGeneration(PlanArt.Schaltplan).Zaehler(false).LegendenText().Text = "1";
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        public ClusterRun ConfigureClusters()
        {
            var run = new ClusterRun();
            try
            {
                Start();
                var model = new ClusterkonfigurationModel();
                var presenter = new ClustersPresenter(model);
                var inverter = new BatterieInvDb2Calc { Name = "BWR test", AC_RatedPower_25C = 4600 };
                var battery = new BatterieDb2Calc { Name = "OPzS test" };
                var row = new QuareTix.PV.Main.Cluster.Cluster(2, inverter, 4, 3, battery, 1.0, 2);

                // The dialog's row list replaces the model's clusters; the single row makes the
                // two clusters counted below.
                presenter.LeaveDialog(model, new List<QuareTix.PV.Main.Cluster.Cluster> { row });

                run.ClusterCount = model.Clusters.Count;
                run.InverterCounts = model.Clusters.Select(c => c.AnzahlWR.Value).ToList();
                run.BatteryCounts = model.Clusters.Select(c => c.AnzahlBatt.Value).ToList();
                run.BatteriesInSeries = model.Clusters.Select(c => c.AnzahlBattReihe).ToList();
                run.InverterNames = model.Clusters.Select(c => c.BattWechselrichter.Parameter.Name).ToList();
                run.Names = model.Clusters.Select(c => c.ClusterName).ToList();
                run.DistinctNames = run.Names.Distinct().Count();

                // The copy is taken after Names was collected, so its name is compared against the
                // clusters as the dialog left them.
                var copy = presenter.CopyCluster(model.Clusters[0]);
                run.CopyBatteryCount = copy.AnzahlBatt.Value;
                run.CopyInverterName = copy.BattWechselrichter.Parameter.Name;
                run.CopyName = copy.ClusterName;
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        /// <summary>The module count of the first area switched to roof mode before any roof is drawn.</summary>
        public string ModulesOfAreaInRoofMode()
        {
            try
            {
                Start();
                var area = ModelClass.Instance.PVModule.Modulfelder[0];
                // Switches the area to roof allocation while no roof or allocation field exists.
                area.IdxEingabeDirektGrafisch = ModuleArea.Generatorauslegung.Dachbelegung;
                // Returned as text so an exception's text can come back through the same string.
                return area.UsedModulAnzahl.ToString();
            }
            catch (Exception ex)
            {
                return ex.ToString();
            }
        }

        /// <summary>The horizontal angles read from a horizon file of these lines, saved as UTF-8 with a byte-order mark.</summary>
        public int[] ReadHorizon(params string[] lines)
        {
            // Unlike the other jobs there is no catch here, so any exception propagates to the
            // test.
            Start();
            var file = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".hor");
            // UTF8Encoding(true) writes the byte-order mark at the file start; the lines "5 10",
            // "0 10", "0 12" give angle 0 twice.
            File.WriteAllText(file, string.Join(Environment.NewLine, lines), new System.Text.UTF8Encoding(true));
            var presenter = new HorizonPresenter(new Dictionary<int, int>(), null);
            presenter.ReadHorizon(file);
            File.Delete(file);
            // Dictionary keys are distinct, so the repeated 0 yields one angle; shifted by 180
            // that gives 180 and 185, and sorting makes the order fixed.
            return presenter.HorizonList.Keys.OrderBy(k => k).ToArray();
        }
    }
}
