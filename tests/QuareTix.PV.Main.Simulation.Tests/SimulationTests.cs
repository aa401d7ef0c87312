/*
 * Tests the main program's simulation start, result evaluation, tariff calculation and hourly CSV
 * export, plus two plant-builder helpers that run directly in the test domain. Each domain-bound
 * test hands a job to InProgramDomain, which copies the exe folder, opens a fresh application
 * domain there and calls a SimulationRunner proxy. Every runner job first calls Start to set up
 * the program's static settings, database and units, then drives one controller or results
 * manager. The job fills a serializable *Run object, which is copied back to the test domain,
 * where its fields are asserted.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main;
using QuareTix.PV.Main.BackUpGenerator;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ErrorHandling;
using QuareTix.PV.Main.Model.Serialization;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Main.Units;
using Xunit;

namespace QuareTix.PV.Main.Simulation.Tests
{
    /// <summary>
    /// Simulation start, result evaluation and hourly CSV export of the main program, each run in an
    /// application domain based in a copy of the exe's folder after the settings part of the start.
    /// </summary>
    [Collection("ProgramState")]
    public class SimulationTests
    {
        /// <summary>
        /// Read from an AssemblyMetadata entry keyed "MainExeDir" on the test assembly; First
        /// throws if the build did not add that entry.
        /// </summary>
        private static string ExeDir => typeof(SimulationTests).Assembly.GetCustomAttributes<AssemblyMetadataAttribute>()
            .First(a => a.Key == "MainExeDir").Value;

        /// <summary>
        /// Each call gets its own copy and its own domain, so static program state
        /// (IniObj.Instance, ModelClass.Instance, config paths) starts fresh and is discarded on
        /// unload instead of leaking into the next test.
        /// </summary>
        private static T InProgramDomain<T>(Func<SimulationRunner, T> job)
        {
            var dir = Path.Combine(Path.GetTempPath(), "qtpv-sim-" + Guid.NewGuid().ToString("N"));
            foreach (var file in Directory.GetFiles(ExeDir, "*", SearchOption.AllDirectories))
            {
                // Cutting off the ExeDir prefix leaves a relative path; trimming the leading
                // separator keeps Path.Combine from treating it as rooted and returning it
                // unchanged, which would copy onto the source.
                var target = Path.Combine(dir, file.Substring(ExeDir.Length).TrimStart('/', '\\'));
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                File.Copy(file, target);
            }
            // The domain reads its settings from the copied exe config, so ConfigInfo paths
            // resolve inside the temporary copy.
            var domain = AppDomain.CreateDomain("simulation", null, new AppDomainSetup
            {
                ApplicationBase = dir,
                ConfigurationFile = Path.Combine(dir, "QuareTixPV.exe.config")
            });
            try
            {
                // The runner is loaded from the copy too, so the program's assemblies load beside their files.
                var runnerFile = Path.Combine(dir, Path.GetFileName(typeof(SimulationRunner).Assembly.Location));
                // Overwrite is on because a file with the runner assembly's name may already be
                // among the copied files.
                File.Copy(typeof(SimulationRunner).Assembly.Location, runnerFile, true);
                // SimulationRunner is a MarshalByRefObject, so this yields a proxy; the job's
                // calls execute in the new domain and only the serializable results come back.
                var runner = (SimulationRunner)domain.CreateInstanceFromAndUnwrap(runnerFile, typeof(SimulationRunner).FullName);
                return job(runner);
            }
            finally
            {
                AppDomain.Unload(domain);
                // Deleting can fail while files are still held open; the IOException is swallowed
                // and the temporary folder is then left behind.
                try { Directory.Delete(dir, true); } catch (IOException) { }
            }
        }

        [Fact(Skip = "A new project stops in DBEntitySerializer at Company.LocalizedCompanyNames: Company's EF relationship names are hidden strings (README, What stays out), and the simulation's checks need the project the template gives.")]
        public void ProjectWithoutClimateFileIsRefused()
        {
            var run = InProgramDomain(r => r.SimulateWithoutClimateFile());

            // Passing run.Error as the message shows the full exception text from the other domain
            // when a job failed.
            Assert.True(run.Error == null, run.Error);
            Assert.True(run.Aborted);
            Assert.Contains(ErrorType.Requirements, run.MessageTypes);
            // The refusal must name the missing climate file, both in the simulation messages and
            // in the error bar.
            Assert.Contains(run.Messages, m => m.Contains("missing.wbv"));
            Assert.Equal(string.Empty, run.ModelString);
            Assert.False(run.ResultFileWritten);
            Assert.Contains(run.ErrorBarMessages, m => m.Contains("missing.wbv"));
        }

        [Fact]
        public void IrradiationPerAreaIsTheSumOfTheLoggedHoursSplitByMonth()
        {
            var run = InProgramDomain(r => r.EvaluateRadiation());

            Assert.True(run.Error == null, run.Error);
            // 8760 hours of 500 W/m² (1.8 MJ/m² each): the year and January (744 hours), in J/m².
            Assert.Equal(8760 * 1.8e6, run.Yearly, 0);
            Assert.Equal(744 * 1.8e6, run.January, 0);
            // The twelve monthly values must add up to the yearly one.
            Assert.Equal(run.Yearly, run.Monthly.Sum(), 0);
            // In the user's unit (kWh/m²): 500 W/m² all year = 4380 kWh/m², at the page's 2 decimals.
            Assert.Equal(4380, run.YearlyInUserUnit, 2);
        }

        [Theory]
        [InlineData(true)]
        [InlineData(false)]
        public void InverterSpecificYieldIsItsEnergyPerKilowattPeak(bool offGrid)
        {
            var run = InProgramDomain(r => r.EvaluateInverter(offGrid));

            Assert.True(run.Error == null, run.Error);
            // The plain model's inverter: 2 of it, each with 9 modules of 250 W, give 4.5 kWp.
            Assert.Equal(4.5, run.DcPower, 6);
            // Specific yield is the yearly AC energy divided by the 4.5 kWp; the check uses zero
            // decimal places.
            Assert.Equal(run.Energy / 4.5, run.SpecificYield, 0);
        }

        [Fact]
        public void HourlyResultsAreWrittenToCsv()
        {
            var run = InProgramDomain(r => r.WriteHourlyCsv());

            Assert.True(run.Error == null, run.Error);
            var lines = run.Lines;
            // Names line: time column, then the signal of the exported logging only.
            Assert.StartsWith(run.TimeCaption + ",", lines[0]);
            Assert.Contains("PV energy", lines[0]);
            Assert.DoesNotContain("Not exported", lines[0]);
            Assert.Contains(lines, l => l.StartsWith(run.YearCaption + ","));
            // Exactly twelve lines begin with a month caption, one per month.
            Assert.Equal(12, run.MonthCaptions.Count(month => lines.Any(l => l.StartsWith(month + ","))));
            // The last lines: one per logged hour, time and the exported column only.
            var hourly = lines.Skip(lines.Length - 2).ToList();
            Assert.StartsWith("1", hourly[0]);
            Assert.Contains("3600000", hourly[0]);
            Assert.StartsWith("2", hourly[1]);
            Assert.Contains("7200000", hourly[1]);
            // Every hourly line has exactly three comma-separated fields, and none holds the 99 of
            // the unexported column.
            Assert.All(hourly, l => Assert.Equal(3, l.Split(',').Length));
            Assert.All(hourly, l => Assert.DoesNotContain("99", l));
        }

        [Fact]
        public void FeedInIncentiveIsTheFedInEnergyTimesTheTariffRate()
        {
            var run = InProgramDomain(r => r.CalculateTariffs());

            Assert.True(run.Error == null, run.Error);
            // 100 kWh fed in each month from 1 January, all of it paid at 0.12 per kWh (the
            // default area's 4.5 kWp lie above the tariff's only grade, 0 kWp): 12 a month, 144 in
            // the first year.
            Assert.Equal(12.0, run.FirstMonth, 5);
            // 100 kWh × 0.12 = 12 per month; twelve months give 144.
            Assert.Equal(144.0, run.FirstYearFeedIn, 5);
        }

        [Fact]
        public void EachModuleStartsWithItsOwnShadingFromTheDirectShadingFile()
        {
            // One 60-minute step for two modules: 3 bytes each, the 2nd horizontal, the 3rd vertical.
            string file = Path.GetTempFileName();
            using (var writer = new BinaryWriter(File.Create(file)))
            {
                // BinaryWriter.Write(int) writes three 4-byte integers as the header, followed by
                // the step bytes.
                writer.Write(2); writer.Write(60); writer.Write(1);
                // Module 0 gets bytes 0,10,20 (horizontal 10, vertical 20); module 1 gets 0,30,40
                // (horizontal 30, vertical 40).
                writer.Write(new byte[] { 0, 10, 20, 0, 30, 40 });
            }
            var shading = SimulationFrameworkPlantBuilder.GetDirectShadowValuesFrom3DBinary(file);
            // The file is deleted before the asserts, so a failed assertion leaves no temporary
            // file.
            File.Delete(file);

            // Only module 0's horizontal value is checked; module 1 is checked in both directions,
            // so the two modules' bytes are read apart.
            Assert.Equal(10, shading[0][0].hor);
            Assert.Equal(30, shading[1][0].hor);
            Assert.Equal(40, shading[1][0].ver);
        }

        [Fact]
        public void OffGridScheduleAndGeneratorCurveKeepEveryValue()
        {
            var parts = new OffGridParts();
            // A priority-1 window from midnight: its switch point at time 0 comes first; a window
            // over the whole day has only that one.
            Assert.StartsWith("1;0,0;28800,1;86400", parts.Parameter(parts.Soc("00:00", "08:00"), SimDict.pn_ZeitReihe));
            // A window from 00:00 to 23:59 yields only the switch point at time 0.
            Assert.Equal("1;0", parts.Parameter(parts.Soc("00:00", "23:59"), SimDict.pn_ZeitReihe));

            var generator = new ZusatzgeneratorModel();
            generator.Parameter.Consumption.Add(new QuareTix.PV.ViewModels.TupelViewModel<double, double> { Value1 = 50, Value2 = 1500 });
            generator.Parameter.Consumption.Add(new QuareTix.PV.ViewModels.TupelViewModel<double, double> { Value1 = 100, Value2 = 2500 });
            // The assigned generator is built by the same code the plant builder uses, so it can
            // be inspected in isolation.
            Component curve = parts.Generator(generator);
            // The consumption values 1500 and 2500 show up divided by 1000, giving 1.5 and 2.5.
            Assert.Equal("1.5;2.5", parts.Parameter(curve, SimDict.pn_Verbrauch));
            // The load values 50 and 100 show up divided by 100, giving 0.5 and 1.
            Assert.Equal("0.5;1", parts.Parameter(curve, SimDict.pn_Auslastung));
        }
    }

    /// <summary>The off-grid builder's SOC schedule and backup generator, as its BuildPlant makes them.</summary>
    public class OffGridParts : PVOffGridPlantBuilder
    {
        public Component Soc(string from, string to)
        {
            // A new Plant per call keeps components from earlier calls out of the result.
            plant = new QuareTix.PV.Calculation.Simulation.Plant();
            var prio = new QuareTix.PV.Main.Consumption.Prio();
            prio.Time1.Value = from;
            prio.Time2.Value = to;
            return MakeSocControl("1", prio);
        }

        public Component Generator(ZusatzgeneratorModel model)
        {
            plant = new QuareTix.PV.Calculation.Simulation.Plant();
            // A bare component serves as the parent argument; only what the builder adds to plant
            // is returned.
            BuildZusatzgenerator(new Component("Inselnetz", "", ""), model);
            // Single throws unless the builder added exactly one component interface.
            return (Component)plant.ComponentInterfaces.Single();
        }

        public string Parameter(Component component, string name)
        {
            // Single throws if the component has no parameter with this name, or more than one.
            return component.ParameterInterfaces.Single(p => p.Name == name).ValueString;
        }
    }

    /// <summary>
    /// The run classes are Serializable so they are copied by value from the program domain back to
    /// the test.
    /// </summary>
    [Serializable]
    public class TariffRun
    {
        public string Error;
        public double FirstMonth;
        public double FirstYearFeedIn;
    }

    [Serializable]
    public class RefusalRun
    {
        public string Error;
        public bool Aborted;
        /// <summary>
        /// The lists start empty, so a run that failed early still returns usable, non-null
        /// collections.
        /// </summary>
        public List<ErrorType> MessageTypes = new List<ErrorType>();
        public List<string> Messages = new List<string>();
        public List<string> ErrorBarMessages = new List<string>();
        public string ModelString;
        public bool ResultFileWritten;
    }

    [Serializable]
    public class RadiationRun
    {
        public string Error;
        public double Yearly;
        public double January;
        public double[] Monthly;
        public double YearlyInUserUnit;
    }

    [Serializable]
    public class InverterYieldRun
    {
        public string Error;
        public double Energy;
        public double DcPower;
        public double SpecificYield;
    }

    [Serializable]
    public class CsvRun
    {
        public string Error;
        public string[] Lines;
        public string TimeCaption;
        public string YearCaption;
        public string[] MonthCaptions;
    }

    /// <summary>Runs the program's own code in the program's application domain.</summary>
    public class SimulationRunner : MarshalByRefObject
    {
        /// <summary>The settings part of the start (Program.Main) and, where the job needs one, a new
        /// project (Program.RunMainWindow).</summary>
        private static void Start(bool newProject = true)
        {
            // A message box of the start would wait for a user: it is closed and named in the failure.
            var dialogs = new List<string>();
            // A WinForms timer ticks through the message loop, which a modal message box runs, so
            // open forms are noticed even while the start waits on a dialog.
            using (var timer = new System.Windows.Forms.Timer { Interval = 200 })
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (var form in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToList())
                    {
                        // The message text is read from a non-public field by reflection; with no
                        // such field, ?. yields null and only the form title is recorded.
                        var text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(form);
                        dialogs.Add(form.Text + " " + text);
                        form.Close();
                    }
                };
                timer.Start();
                // The invariant culture fixes '.' as the decimal mark for the number text the
                // tests compare.
                Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture;
                var config = new ConfigController();
                config.SetProgramValues();
                config.SetConfigValues();
                if (!config.CheckAllDocumentsExists())
                {
                    // The dialogs recorded so far explain which documents the check reported.
                    throw new InvalidOperationException("Missing documents: " + string.Join("; ", dialogs));
                }
                // The regional template settings are initialised only when the new-project
                // settings are not yet set up.
                if (!IniObj.Instance.ProjectNew.IsInitialised)
                {
                    IniObj.Instance.ProjectNew.InitialiseRegionalTemplateSettingByCulture();
                }
                config.SetDefaultTemplatePath();
                // The unit repository and current unit system are set before any result is
                // converted into the user's units.
                UnitConvert.Repository = new UnitConverterRepository(ConfigInfo.UnitConverterData);
                UnitSystems.CurrentSystemId = IniObj.Instance.UserUnitSystem;
                DbInitializer.GetInstance().InitializeDB();
                // Jobs passing false work on ModelClass.Instance as it stands after the settings
                // steps.
                if (newProject) ModelClass.NewProject();
            }
            // The check runs after the timer is disposed, so a dialog that was closed still fails
            // the start even when every step succeeded.
            if (dialogs.Count > 0)
            {
                throw new InvalidOperationException("The start showed: " + string.Join("; ", dialogs));
            }
        }

        public RefusalRun SimulateWithoutClimateFile()
        {
            var run = new RefusalRun();
            try
            {
                Start();
                // Turning the aborted-message off keeps the abort from opening a box that nobody
                // would close.
                IniObj.Instance.ShowSimulationAbortedMessage = false;
                var errorBar = new RecordingErrorBar();
                ErrorController.Instance.ErrorBar = errorBar;
                // Removing a leftover results file means ResultFileWritten reports only what this
                // run wrote.
                if (File.Exists(ConfigInfo.SimResultsHourlyPath)) File.Delete(ConfigInfo.SimResultsHourlyPath);
                ModelClass.Instance.Meteo.SetMeteoFile(Path.Combine(ConfigInfo.TempDir, "missing.wbv"));

                // The test expects the return value to be true, meaning the start was refused.
                run.Aborted = new SimulationController().StartSimulation();

                var results = ModelClass.Instance.Result.SimulationResults;
                run.MessageTypes = results.Meldungen.Select(m => m.Type).ToList();
                run.Messages = results.Meldungen.Select(m => m.Message).ToList();
                run.ModelString = results.ModelString;
                run.ErrorBarMessages = errorBar.Messages;
                run.ResultFileWritten = File.Exists(ConfigInfo.SimResultsHourlyPath);
            }
            catch (Exception ex)
            {
                // Failures come back as text in Error, with any fields filled before the failure
                // kept.
                run.Error = ex.ToString();
            }
            return run;
        }

        public RadiationRun EvaluateRadiation()
        {
            var run = new RadiationRun();
            try
            {
                Start(false);
                var manager = new RadiationPerSquareMeterResultsManager();
                // The framework's hourly log: the end of each hour and the irradiation of that hour.
                double[] time = Enumerable.Range(1, 8760).Select(h => h * 3600.0).ToArray();
                // Only the first logging of the first group is filled: 500 W/m² × 3600 s = 1.8e6
                // J/m² per hour.
                manager.ResultGroups[0].Loggings[0].Values = Enumerable.Repeat(500.0 * 3600, 8760).ToArray();

                manager.CalculateResults(time);

                run.Yearly = manager.Radiation.YearlyValueSI;
                run.Monthly = manager.Radiation.MonthlyValuesSI;
                run.January = run.Monthly[0];
                // In kWh/m²: 8760 × 500 W/m² / 1000 = 4380.
                run.YearlyInUserUnit = manager.Radiation.ValueInCurrentUnitSystemAsDouble(UnitTypes.Radiation);
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        /// <summary>The off-grid or grid-connected results of the plain model with a 250 W module, each logging 1 kWh an hour.</summary>
        public InverterYieldRun EvaluateInverter(bool offGrid)
        {
            var run = new InverterYieldRun();
            try
            {
                Start(false);
                // The first module field gets a 250 W module, the figure the 4.5 kWp expectation
                // is built on.
                ModelClass.Instance.PVModule.Modulfelder[0].Modul = new PV.Contracts.Model.Products_PVModule
                {
                    ID = Guid.NewGuid(), Name = "Test module", SpecifiedOutputPower = 250, StandardPartLoadOperation = true, CellCount = 60,
                    OpenCircuitVoltage = 40, MPP_Voltage = 32, MPP_Current = 7.8, ShortCircuitCurrent = 8.3, ModuleEfficiency = 0.15
                };
                // The first inverter of the first connection is replaced by a grid-connected test
                // inverter, for both the off-grid and grid-connected case.
                ModelClass.Instance.InverterData.Verschaltungen[0][0].Inverter =
                    new QuareTix.PV.Main.Inverter.InverterWrapper(new PV.Contracts.Model.Products_PVInvGridConn { ID = Guid.NewGuid(), Name = "Test inverter" });
                SimulationFrameworkResultsManager manager = offGrid ? (SimulationFrameworkResultsManager)new OffGridResultsManager() : new OnGridResultsManager();
                double[] time = Enumerable.Range(1, 8760).Select(h => h * 3600.0).ToArray();
                // Every logging of every group records 3.6e6 J, that is 1 kWh, in each hour.
                foreach (var logging in manager.ResultGroups.SelectMany(g => g.Loggings))
                    logging.Values = Enumerable.Repeat(3.6e6, 8760).ToArray();

                manager.CalculateResults(time);

                // Single throws unless the results hold exactly one inverter.
                var inverter = manager.Results.InverterResults.Single();
                run.Energy = inverter.PVGeneratorenergieAC.YearlyValueSI;
                run.DcPower = inverter.DCPower;
                run.SpecificYield = inverter.SpezJahresErtrag.YearlyValueSI;
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        public TariffRun CalculateTariffs()
        {
            var run = new TariffRun();
            try
            {
                Start(false);
                var model = ModelClass.Instance;
                // Commissioned on 1 January, the tariff valid from then on (as the project page sets it).
                model.ProjectData.InbetriebnahmeDatum.Value = new DateTime(2025, 1, 1);
                var tariff = model.ProductionTariffList.ProductionTariffModels[0];
                tariff.Zoning = false;
                // A single range with Key 0 and rate 0.12, so any plant size falls in it.
                tariff.FeedInTariff.RangeValues = new List<PV.ViewModels.ProductionTariffRangeValues>
                {
                    new PV.ViewModels.ProductionTariffRangeValues { Id = Guid.NewGuid(), Range = 100, Key = 0, Value = 0.12 }
                };
                model.ProductionTariffList.UpdateTariffGueltigkeit(true, model.ProjectData.InbetriebnahmeDatum.Value);
                var feedIn = model.Result.SimulationResults.ResultsVerbrauch.Netzeinspeisung;
                // 100 kWh = 100 × 3.6e6 J per month; the yearly value of 1200 kWh matches the
                // twelve months.
                feedIn.MonthlyValuesSI = Enumerable.Repeat(100 * 3.6e6, 12).ToArray();
                feedIn.YearlyValueSI = 1200 * 3.6e6;

                new SimulationController().CalculateTariffs();

                // Read from the economy model, which CalculateTariffs fills.
                run.FirstMonth = model.EconomyModel.MonatlicheVerguetung[0];
                run.FirstYearFeedIn = model.EconomyModel.JaehrlicheEinspeiseverguetung;
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }

        public CsvRun WriteHourlyCsv()
        {
            var run = new CsvRun();
            try
            {
                Start(false);
                // One logging is exported and one is not, so the CSV test can see that the filter
                // applies.
                var exported = new SimulationManagerLogging("PVGenerator", "P", "PV energy", 0) { ExportInCsv = true };
                var notExported = new SimulationManagerLogging("Netz", "P", "Not exported", 0) { ExportInCsv = false };
                var group = new SimulationManagerResult();
                // A direct result with a no-op calculation gives the group a yearly value (1.08e7
                // J, i.e. 3 kWh) without running a simulation.
                var energy = new SimulationResult(Quantity.Energie) { YearlyValueSI = 1.08e7 };
                group.DirectResultsList.Add(energy, (values, time, result) => { });
                group.Loggings.Add(exported);
                group.Loggings.Add(notExported);
                // The groups are registered before writing, and the export uses them to decide
                // which columns to keep.
                ResultsToFileWriteController.RememberResultGroups(new List<SimulationManagerResult> { group });

                // The hourly result file as the export reads it: names, units, one line per hour.
                File.WriteAllText(ConfigInfo.SimResultsHourlyPath,
                    "Stunde\tPVGenerator_P\tNetz_P\n-\tWs\tWs\n1\t3600000\t99\n2\t7200000\t99\n");
                // The CSV is written into the domain's temporary directory, which is deleted
                // together with the copy.
                var csv = Path.Combine(ConfigInfo.TempDir, "hourly.csv");
                // A comma separator matches the Split(',') and the "caption," prefixes the test
                // checks.
                var options = new ExportOptions { ListSeparator = "," };

                ResultsToFileWriteController.WriteResultsToFile(csv, options);

                run.Lines = File.ReadAllLines(csv);
                // Captions are read in the program domain, so they match the resource culture the
                // export used.
                run.TimeCaption = Properties.Resources.RS_Zeit;
                run.YearCaption = Properties.Resources.RS_Jahr;
                run.MonthCaptions = new[] { Properties.Resources.RS_Jan, Properties.Resources.RS_Feb, Properties.Resources.RS_Mar,
                    Properties.Resources.RS_Apr, Properties.Resources.RS_Mai, Properties.Resources.RS_Jun, Properties.Resources.RS_Jul,
                    Properties.Resources.RS_Aug, Properties.Resources.RS_Sep, Properties.Resources.RS_Okt, Properties.Resources.RS_Nov,
                    Properties.Resources.RS_Dez };
            }
            catch (Exception ex)
            {
                run.Error = ex.ToString();
            }
            return run;
        }
    }

    /// <summary>Message bar of the test: records the messages the error controller hands it.</summary>
    public class RecordingErrorBar : IErrorBar
    {
        public List<string> Messages = new List<string>();

        public void SetErrorMessages(List<Error> fehlerCode)
        {
            // The text of every handed error is appended; messages from repeated calls accumulate.
            Messages.AddRange(fehlerCode.Select(e => e.ErrorText));
        }

        /// <summary>
        /// Blinking has no effect on the recording.
        /// </summary>
        public void SetBlink()
        {
        }
    }
}
