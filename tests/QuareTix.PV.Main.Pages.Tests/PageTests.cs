using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Linq;
using GeoNames;
using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.EconomyOffGrid;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Project;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Main.WorkflowManager;
using QuareTix.PV.Serialization1;
using QuareTix.PV.ViewModels;
using Xunit;

namespace QuareTix.PV.Main.Pages.Tests
{
    /// <summary>System and climate page: project type and the climate chosen in the MeteoSyn program.</summary>
    [Collection("program")]
    public class SystemPageTests
    {
        [Fact]
        public void ProjectTypeDecidesThePagesAndTheEconomy()
        {
            ModelClass m = ProgramEnvironment.Model();

            m.SystemData.ID = "221";
            m.SystemData.EcononmyID = "00";

            Assert.True(m.SystemData.OffGrid);
            Assert.True(m.SystemData.HasConsumption);
            Assert.False(m.SystemData.HasCable);
            Assert.True(m.SystemData.WithPVSOLEconomy);
            Assert.Equal("221", new ProjectTypeWorkflow(FeatureSettings.Inst).GetCurrentProjectType().SystemType.Id);
        }

        [Fact]
        public void EconomyOutsideTheCatalogueIsRefused()
        {
            ModelClass m = ProgramEnvironment.Model();

            Assert.Throws<InvalidOperationException>(() => m.SystemData.EcononmyID = "07");
        }

        private sealed class FastSelectionView : IDbEditView<MeteoFastSelectionViewModel>
        {
            public MeteoFastSelectionViewModel ViewModel { get; set; }
            public void Initialize() { }
        }

        [Fact]
        public void FastSelectionShowsTheClimateFileAmongTheLocationsOfItsCountry()
        {
            ProgramEnvironment.Model();
            string file = Path.Combine(Path.GetTempPath(), "PagesTests", Guid.NewGuid().ToString("N"), "Potsdam.wbv");
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            var header = new WbvHeader { Name = "Potsdam", Country = "DEU", Lat = 52.4, Lon = -13.1, TZone = -1, Alt = 35, Gm = 1000000, Tm = 9.5,
                ZeitraumVon = new DateTime(1991, 1, 1), ZeitraumBis = new DateTime(2010, 12, 31), DSource = "DWD" };
            new WBVFileWriter().Write(file, header, new WbvContent());
            new global::QuareTix.MeteoSynApi.MeteoSynApi().ImportWbv(file);
            // A location of the same country listed before it.
            new global::QuareTix.MeteoSynApi.MeteoSynApi().ImportWbv(ClimateFile(Path.GetDirectoryName(file), "Aachen", 50.8));
            global::QuareTix.MeteoSyn.Location notified = null;
            var view = new FastSelectionView();

            new MeteoFastSelectionPresenter(view, () => Guid.Empty, location => notified = location, file).Initialize();

            Assert.Equal("Potsdam", notified.Name);
            Assert.Equal("Potsdam", view.ViewModel.Locations[view.ViewModel.SelectedLoactionId]);
        }

        /// <summary>A climate file of a country MeteoSyn doesn't list (USA) leaves the fast selection as it is.</summary>
        [Fact]
        public void FastSelectionKeepsItsLocationForAClimateFileOfAnUnlistedCountry()
        {
            ProgramEnvironment.Model();
            string folder = Path.Combine(Path.GetTempPath(), "PagesTests", Guid.NewGuid().ToString("N"));
            string aachen = ClimateFile(folder, "Aachen", 50.8);
            new global::QuareTix.MeteoSynApi.MeteoSynApi().ImportWbv(aachen);
            string boulder = Path.Combine(folder, "Boulder.wbv");
            new WBVFileWriter().Write(boulder, new WbvHeader { Name = "Boulder", Country = "USA", Lat = 40.0, Lon = 105.3, TZone = 7, Alt = 1655, Gm = 1600000, Tm = 11,
                ZeitraumVon = new DateTime(1991, 1, 1), ZeitraumBis = new DateTime(2010, 12, 31), DSource = "NREL" }, new WbvContent());
            global::QuareTix.MeteoSyn.Location notified = null;
            var view = new FastSelectionView();
            var presenter = new MeteoFastSelectionPresenter(view, () => Guid.Empty, location => notified = location, aachen);
            presenter.Initialize();
            view.ViewModel.OnRefreshView = new DelegateCommand(() => { });

            presenter.SelectLocation(boulder);

            Assert.Equal("Aachen", view.ViewModel.Locations[view.ViewModel.SelectedLoactionId]);
            notified = null;
            new MeteoFastSelectionPresenter(new FastSelectionView(), () => Guid.Empty, location => notified = location, boulder).Initialize();
            Assert.Null(notified);
        }

        /// <summary>
        /// The page as the workflow loads it, on a model whose climate file MeteoSyn knows: the project types are
        /// listed by name, and the fast selection shows the climate's location (and hands it to the model, whose
        /// error check needs the wired inverter).
        /// </summary>
        [Fact]
        public void PageListsTheProjectTypesByNameAndTheLocationOfTheClimateFile()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.Meteo.SetMeteoFile(ConfigInfo.MeteoDefaultPath);
            new global::QuareTix.MeteoSynApi.MeteoSynApi().ImportWbv(ConfigInfo.MeteoDefaultPath);
            var page = new QuareTix.PV.Main.GUI.ucSystem("System") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();

                page.LoadPage();

                var types = page.Controls.Find("comboBoxSystemTyp", true).Cast<ComboBox>().Single();
                Assert.Equal(((ProjectType)types.SelectedItem).DisplayName, types.Text);
                Assert.Equal(m.Meteo.MeteoName, page.Controls.Find("comboboxLocations", true).Single().Text);
            }
        }

        /// <summary>
        /// The grid dialog of the system page (FormACNetz) with curtailment on: a share typed into it, 60 %, and left with Tab,
        /// is taken with OK as the fraction the simulation reads.
        /// </summary>
        [Fact]
        public void GridDialogTakesATypedCurtailmentShareWithOk()
        {
            ModelClass m = ProgramEnvironment.Model();
            bool feature = FeatureSettings.Inst.WithEinspeiseAbregelung;
            bool curtailed = m.ACNetz.IstProzentualeAbregelung;
            double share = m.ACNetz.ProzentualeAbregelung.Value;
            // An edition with the curtailment feature (features item "abregelung"); the shipped one hides it.
            var withCurtailment = typeof(FeatureSettings).GetProperty(nameof(FeatureSettings.WithEinspeiseAbregelung));
            withCurtailment.SetValue(FeatureSettings.Inst, true);
            m.ACNetz.IstProzentualeAbregelung = true;
            try
            {
                using (var timer = new Timer { Interval = 200 })
                using (var dialog = new QuareTix.PV.Main.GUI.FormACNetz())
                {
                    timer.Tick += (sender, e) =>
                    {
                        timer.Stop();
                        var editor = (TextBox)dialog.Controls.Find("ultraNumericAbregelung", true).Single();
                        XWindows.Type(editor, "60");
                        dialog.SelectNextControl(editor, true, true, true, true);
                        ((Button)dialog.Controls.Find("btnOk", true).Single()).PerformClick();
                    };
                    timer.Start();
                    dialog.ShowDialog();
                }

                Assert.Equal(0.6, m.ACNetz.ProzentualeAbregelung.Value, 6);
            }
            finally
            {
                withCurtailment.SetValue(FeatureSettings.Inst, feature);
                m.ACNetz.IstProzentualeAbregelung = curtailed;
                m.ACNetz.ProzentualeAbregelung.Value = share;
            }
        }

        /// <summary>
        /// The hand-off with MeteoSyn: the climate selection (the full one, by this edition's features) starts the
        /// MeteoSyn program its profile names, as MeteoSyn's installer enters it, and takes the file of the location
        /// chosen there with OK; Cancel leaves the one chosen before. MeteoSyn builds a fresh location database of
        /// three climate files (its settings and database are put back afterwards); its window is operated on the X display.
        /// </summary>
        [Fact]
        public void FullClimateSelectionTakesTheLocationChosenWithOkInMeteoSyn()
        {
            ProgramEnvironment.Model();
            // The edition's features, read at start as Main does.
            _ = FeatureSettings.Inst;
            string data = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData);
            string ini = Path.Combine(data, "Gardazo DalreRel", "alsavex_config.ini");
            string db = Path.Combine(data, "Northwind Solar", "MeteoSyn", "meteosyn.sdf");
            string marker = Path.Combine(data, "Northwind Solar", "MeteoSyn", "mnd_data", "wvdata.rdm");
            string profile = Path.Combine(data, "MeteoSyn", "DB");
            string iniBefore = File.Exists(ini) ? File.ReadAllText(ini) : null;
            bool markerBefore = File.Exists(marker);
            if (File.Exists(db)) File.Move(db, db + ".before");
            try
            {
                string folder = Path.Combine(Path.GetTempPath(), "PagesTests", Guid.NewGuid().ToString("N"));
                string aachen = ClimateFile(folder, "Aachen", 50.8), celle = ClimateFile(folder, "Celle", 52.6);
                ClimateFile(folder, "Berlin", 52.5);
                Directory.CreateDirectory(Path.GetDirectoryName(ini));
                File.WriteAllText(ini, "[MeteoSyn]\nWBV=" + folder + "\n");
                Directory.CreateDirectory(Path.GetDirectoryName(marker));
                File.WriteAllBytes(marker, new byte[0]);
                Directory.CreateDirectory(Path.GetDirectoryName(profile));
                string meteoSyn = typeof(SystemPageTests).Assembly.GetCustomAttributes(false).OfType<System.Reflection.AssemblyMetadataAttribute>().Single(a => a.Key == "MeteoSynExe").Value;
                File.WriteAllText(profile, "[MeteoSyn.wbv]\nPATH=" + meteoSyn + "\n");

                Assert.Equal(celle, ChooseInMeteoSyn("old.wbv", 2, "Celle", "OK"));
                Assert.Equal(aachen, ChooseInMeteoSyn(celle, 0, "Aachen", "OK"));
                Assert.Equal(aachen, ChooseInMeteoSyn(aachen, 2, "Celle", "Cancel"));
            }
            finally
            {
                if (iniBefore == null) File.Delete(ini); else File.WriteAllText(ini, iniBefore);
                if (!markerBefore) File.Delete(marker);
                File.Delete(db);
                if (File.Exists(db + ".before")) File.Move(db + ".before", db);
            }
        }

        private static string ClimateFile(string folder, string name, double lat)
        {
            string file = Path.Combine(folder, "DEU", name + ".wbv");
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            var header = new WbvHeader { Name = name, Country = "DEU", Lat = lat, Lon = -10, TZone = -1, Alt = 100, Gm = 1000000, Tm = 9.5,
                ZeitraumVon = new DateTime(1991, 1, 1), ZeitraumBis = new DateTime(2010, 12, 31), DSource = "DWD" };
            new WBVFileWriter().Write(file, header, new WbvContent());
            return file;
        }

        /// <summary>
        /// The climate selection as the system page starts it (MeteoSynPresenter), with the location in the given row
        /// of MeteoSyn's list clicked until MeteoSyn shows it as selected, then MeteoSyn's button OK or Cancel; gives
        /// the file the selection returns.
        /// </summary>
        private static string ChooseInMeteoSyn(string current, int row, string name, string button)
        {
            string chosen = null;
            var selection = System.Threading.Tasks.Task.Run(() => ProgramEnvironment.WithWindowsClosed("MessageBox", () => new MeteoSynPresenter().ShowMeteoSyn(current, out chosen)));
            IntPtr form = XWindows.Find(text => text == "MeteoSyn");
            // The label of the selected location ("<name> 1991 - 2010") and the grid of the tab "List" (rows of 22 pixels under a header of 23).
            IntPtr label = XWindows.Find(text => text.EndsWith(" 1991 - 2010"), form);
            IntPtr grid = XWindows.FirstChild(XWindows.Find(text => text == "Locations", XWindows.Find(text => text == "List", form)), 3);
            for (int i = 0; !XWindows.Name(label).StartsWith(name); i++)
            {
                Assert.True(i < 20, "MeteoSyn does not select " + name);
                XWindows.Click(grid, 60, 34 + 22 * row);
                System.Threading.Thread.Sleep(500);
            }
            XWindows.Click(XWindows.FirstChild(XWindows.Find(text => text == button, form), 1), 10, 10);
            Assert.True(selection.Wait(60000));
            return chosen;
        }

        [Fact]
        public void ClimateSelectionWithoutMeteoSynProgramIsRefused()
        {
            string profile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "MeteoSyn", "DB");
            Directory.CreateDirectory(Path.GetDirectoryName(profile));
            File.WriteAllText(profile, "[MeteoSyn.wbv]\nPATH=/bin/true\n");

            var wrapper = new MeteoSynWrapper("old.wbv", false);

            Assert.Null(wrapper.GetSelectedLocation());
            Assert.False(string.IsNullOrEmpty(wrapper.LastErrorMessage));
        }
    }

    /// <summary>
    /// Main window as the program's start builds it (Program.RunMainWindow), showing its first page, around the test
    /// plant on a fresh plain model (the other tests leave areas and wirings that would block page changes) as a
    /// project file brings it: module and inverter of a maker, their data cached for the project save of the first
    /// page change (the database holds neither), the inverter sized to its two times nine modules.
    /// </summary>
    [Collection("program")]
    public class MainWindowTests : IDisposable
    {
        private readonly ModelClass m;
        private readonly QuareTix.PV.Main.GUI.FormMain form;
        private readonly UcBtnPanel stepBar;
        private readonly IStatusReporter status = ProgramEnvironment.StatusReporter();
        private readonly WorkflowController workflow;

        public MainWindowTests()
        {
            typeof(ModelClass).GetField("instance", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Static).SetValue(null, null);
            m = ProgramEnvironment.ModelWithWiredModuleArea();
            form = new QuareTix.PV.Main.GUI.FormMain(PVDBViewLoader.GetConstraintManager());
            stepBar = new UcBtnPanel();
            var inverter = m.InverterData.Verschaltungen[0][0].Inverter.DbInverter;
            inverter.MaxCurrentDC = 30;
            inverter.AC_PowerRating = 2.5;
            QuareTix.PV.Main.Serialization.Save.AddDbXmlToSaveXmlList(m.PVModule.ModulfeldSelected.Modul.ID, new XElement("Module"));
            QuareTix.PV.Main.Serialization.Save.AddDbXmlToSaveXmlList(inverter.ID, new XElement("Inverter"));
            var statusPanel = new StatusPanel(status);
            form.PnNavigation.Controls.Add(stepBar);
            form.Pa_Projektstatus.Controls.Add(statusPanel);
            form.StatusObserver = statusPanel;
            workflow = new WorkflowController { ButtonPanel = stepBar, MainPresenter = form.Presenter };
            form.Show();
            typeof(WorkflowController).GetMethod("ResetMainMethods", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
                .Invoke(workflow, new object[] { statusPanel });
        }

        public void Dispose() => form.Dispose();

        [Fact]
        public void StatusListsTheSummariesOfTheEnabledPages()
        {
            m.SystemData.ID = "032";
            m.SystemData.EcononmyID = "00";

            workflow.SetPagesForProjectType();

            var content = status.StatusContent;
            Assert.Equal(new[] { "ProjectView", "DCCableConnectionView", "InverterConnectionView", "EnergyProductionView", "EconomyView" }, content.Keys);
            Assert.Contains(((Group)content["DCCableConnectionView"][1]).Content, row => row.Text2 == "Test module");
            Assert.Contains(((Group)content["InverterConnectionView"][1]).Content, row => row.Text2 == "Test inverter");
        }

        [Fact]
        public void VariantButtonGoesToTheOffGridEconomyPage()
        {
            m.SystemData.ID = "221";
            m.SystemData.EcononmyID = "02";
            // The off-grid check lets the page change pass with at least 4.8 kWh of battery energy per kWp.
            m.Clusterkonfiguration.Clusters[0].AnzahlBatt.Value = 12;
            workflow.SetPagesForProjectType();

            stepBar.Controls.OfType<Button>().Single(b => "ucEconomyOffGrid".Equals(b.Tag)).PerformClick();

            var page = (QuareTix.PV.Main.GUI.ucEconomyOffGrid)WorkflowSetting.Instance.PageList["ucEconomyOffGrid"];
            var components = page.Controls.OfType<DataGridView>().Single().Rows.Cast<DataGridViewRow>().Select(row => row.Cells[1].Value);
            Assert.Equal(new object[] { "Test module", "Test inverter" }, components.Take(2));
        }
    }

    /// <summary>Message bar below the pages: the checks' messages, sorted by their kind.</summary>
    [Collection("program")]
    public class MessageBarTests
    {
        [Fact]
        public void HintsAreListedAfterErrors()
        {
            ProgramEnvironment.Model();
            using (var bar = new QuareTix.PV.Main.ErrorHandling.UcErrorBar())
            {
                bar.SetErrorMessages(new[] { new Error("No consumption", ErrorType.Info), new Error("Too many modules", ErrorType.Error) }.ToList());

                // Row 0 is the bar's spacer.
                Assert.Equal(new object[] { "Too many modules", "No consumption" }, bar.DgvFehler.Rows.Cast<DataGridViewRow>().Skip(1).Select(row => row.Cells[1].Value));
            }
        }
    }

    /// <summary>Project data page: the page loaded with the project, and the ZIP look-up at the geo names service (its loopback stand-in).</summary>
    [Collection("program")]
    public class ProjectPageTests
    {
        [Fact]
        public void ZipLookUpFillsCityAndRegion()
        {
            ModelClass m = ProgramEnvironment.Model();
            using (var server = new GeoNamesServer())
            {
                GeoNamesClient.ServiceUri = new Uri(server.BaseUrl);

                string state = null, city = null;
                ProgramEnvironment.WithWindowsClosed("MessageBox", () =>
                {
                    new AnschriftPresenter(m.ProjectData.AnlagenStandort).Zipcodesearch("79098", "DE", "DEU", out state, out city);
                    return true;
                });

                Assert.Equal("Freiburg im Breisgau", city);
                Assert.Equal("Baden-Württemberg", state);
            }
        }

        [Fact]
        public void UnknownZipGivesNoPlace()
        {
            ModelClass m = ProgramEnvironment.Model();
            using (var server = new GeoNamesServer())
            {
                GeoNamesClient.ServiceUri = new Uri(server.BaseUrl);
                string state = null, city = null;

                ProgramEnvironment.WithWindowsClosed("MessageBox", () =>
                {
                    new AnschriftPresenter(m.ProjectData.AnlagenStandort).Zipcodesearch("00000", "DE", "DEU", out state, out city);
                    return true;
                });

                Assert.Equal(string.Empty, city);
                Assert.Equal(string.Empty, state);
            }
        }

        /// <summary>A look-up that fails behind the progress window reaches its caller as the error it raised.</summary>
        [Fact]
        public void FailedLookUpBehindTheProgressWindowReachesTheCaller()
        {
            var presenter = new ProgressPresenter(new ProgressView("GeoNames")) { BackgroundProcess = input => throw new TimeoutException() };

            Assert.Throws<TimeoutException>(() => ProgramEnvironment.WithWindowsClosed("MessageBox", () => { presenter.Activate(); return true; }));
        }

        /// <summary>
        /// The page as the workflow loads it shows the project's description and site address in their formatted text
        /// editors (its commissioning date runs the error check, which needs the wired inverter).
        /// </summary>
        [Fact]
        public void PageShowsTheDescriptionAndTheAddressAndTakesATypedDescription()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.ProjectData.Projektbeschreibung.Value = "Roof of the barn";
            m.ProjectData.AnlagenStandort.Anschrift.Value = "Main street 1";
            var page = new QuareTix.PV.Main.GUI.ucProject("Project") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();

                page.LoadPage();

                // fteDescription and fteAddress, under their designer names.
                Assert.Equal("Roof of the barn", page.Controls.Find("fteDescription", true).Single().Text);
                Assert.Equal("Main street 1", page.Controls.Find("fteAddress", true).Single().Text);

                // The user types a new description and leaves the editor.
                page.Controls.Find("fteDescription", true).Single().Text = "Roof of the stable";
                form.ValidateChildren();

                Assert.Equal("Roof of the stable", m.ProjectData.Projektbeschreibung.Value);
            }
        }
    }

    /// <summary>Project data page: the site check of the project.</summary>
    [Collection("program")]
    public class ProjectCheckTests
    {
        [Fact]
        public void SiteZipWithOtherSignsIsRefused()
        {
            ModelClass m = ProgramEnvironment.Model();
            m.ProjectData.AnlagenStandort.ZIPCode.Value = "D-79098";
            Assert.Empty(m.ProjectData.LocationData.CheckForErrors());

            m.ProjectData.AnlagenStandort.ZIPCode.Value = "79#98";

            Assert.Single(m.ProjectData.LocationData.CheckForErrors());
        }
    }

    /// <summary>PV field page: module areas, horizon and degradation.</summary>
    [Collection("program")]
    public class PvFieldPageTests
    {
        private sealed class View : IPvFieldView
        {
            public Control FastSelctionHost { get; set; } = new Panel();
            public void RefreshData() { }
            public void SetInformationText() { }
            public void CheckIfRoofAndLoad() { }
            public void RefreshPage() { }
            public void UpdateStatus() { }
        }

        /// <summary>
        /// The program's plain model, with the module put in by the test (the template's default module
        /// stops ModelClass.NewProject on the hidden strings, README: What stays out).
        /// </summary>
        [Fact]
        public void ModuleAreasAreAddedCopiedAndRenamed()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            ModuleArea original = m.PVModule.ModulfeldSelected;
            int before = m.PVModule.Modulfelder.Count;
            var presenter = new PvFieldPresenter(new View());

            presenter.NewModulArea();
            Assert.Equal(before + 1, m.PVModule.Modulfelder.Count);
            m.PVModule.SelectedIdx = 0;
            presenter.CopyModulArea();
            presenter.RenameModulArea("South roof");

            Assert.Equal(before + 2, m.PVModule.Modulfelder.Count);
            ModuleArea copy = m.PVModule.ModulfeldSelected;
            Assert.NotEqual(original.ModulfeldId, copy.ModulfeldId);
            Assert.Equal(original.Modul.ID, copy.Modul.ID);
            Assert.Equal(12, copy.ModulanzahlDirekteEingabe.Value);
            Assert.Equal("South roof", copy.ModulflaechenName);
        }

        /// <summary>The module fast selection lists the shipped database's makers and modules (stored procedure Parameter_fastDS2_PvModules) and follows the deletion.</summary>
        [Fact]
        public void DeletedModuleAreaIsRemoved()
        {
            ModelClass m = ProgramEnvironment.Model();
            Products_PVModule module;
            using (var service = new PvModuleService())
            {
                module = service.GetPvModuleFromId(DBQuareTixDefaults.PvModule);
            }
            m.PVModule.ModulfeldSelected.Modul = module;
            var view = new View();
            var presenter = new PvFieldPresenter(view);
            presenter.InitDbFastSelection();
            var selection = ((IDbEditView<DbFastselectionViewModel>)view.FastSelctionHost.Controls[0]).ViewModel;
            Assert.Equal("QuareTix", selection.FilteredDatasets1[selection.SelectedDataset1Id]);
            Assert.Contains("Example Solar", selection.FilteredDatasets1.Values);
            Assert.Contains(selection.FilteredDatasets2, p => p.ProductOrTariffName == "Standard module 250 Wp");
            presenter.NewModulArea();
            presenter.NewModulArea();
            // The last area is deleted; the one before it, which becomes selected, has the module.
            m.PVModule.Modulfelder[m.PVModule.Modulfelder.Count - 2].Modul = module;
            ModuleArea deleted = m.PVModule.Modulfelder.Last();
            m.PVModule.SelectedIdx = m.PVModule.Modulfelder.Count - 1;
            int before = m.PVModule.Modulfelder.Count;

            presenter.DeleteModulArea();

            Assert.Equal(before - 1, m.PVModule.Modulfelder.Count);
            Assert.DoesNotContain(deleted, m.PVModule.Modulfelder);
            Assert.Equal(module.ID, selection.SelectedDataset2Id);
        }

        /// <summary>The desired generator power dialog of a new module area opens on its default power, 5 kWp, and OK gives the module count for it.</summary>
        [Fact]
        public void GeneratorPowerDialogOfANewAreaGivesTheModulesOfItsDefaultPower()
        {
            Products_PVModule module = ProgramEnvironment.ModelWithWiredModuleArea().PVModule.ModulfeldSelected.Modul;
            var presenter = new PvFieldPresenter(new View());
            presenter.NewModulArea();
            ModuleArea area = ProgramEnvironment.Model().PVModule.ModulfeldSelected;
            area.Modul = module;
            using (var timer = new Timer { Interval = 200 })
            {
                timer.Tick += (sender, e) =>
                {
                    timer.Stop();
                    var dialog = Application.OpenForms.OfType<QuareTix.PV.Main.GUI.FormDimensionierungsfaktor>().Single();
                    QuareTix.Common.Forms.GuiConfig.GetAllControls(dialog).OfType<Button>().Single(b => b.Text == QuareTix.PV.Main.Properties.Resources.RS_Ok).PerformClick();
                };
                timer.Start();
                presenter.ShowDimensionerungsfaktor();
            }

            // 5 kWp of 250 W modules.
            Assert.Equal(20, area.ModulanzahlDirekteEingabe.Value);
        }

        [Theory]
        [InlineData("400", "10")]
        [InlineData("180", "95")]
        public void HorizonPointOutsideItsAnglesIsRefused(string azimuth, string elevation)
        {
            ModelClass m = ProgramEnvironment.Model();
            // A module area without horizon points (the plain model is shared by the tests).
            m.PVModule.ModulfeldSelected.Verschattung = new Verschattung();
            var horizon = new HorizonPresenter(m.PVModule.ModulfeldSelected.Verschattung.HorizonPoints, m.Meteo.GeometricData);
            int before = horizon.HorizonList.Count;

            Assert.False(horizon.ValidatePoint(before, azimuth, elevation));
            Assert.False(string.IsNullOrEmpty(horizon.ErrorString));
            Assert.Equal(before, horizon.HorizonList.Count);
            Assert.True(horizon.ValidatePoint(before, "180", "20"));
            Assert.Equal(20, horizon.HorizonList[180]);
        }

        [Fact]
        public void LogarithmicDegradationGainingPowerIsRefused()
        {
            ModuleArea area = ProgramEnvironment.Model().PVModule.ModulfeldSelected;
            area.IdxModuldegradation = ModuleArea.Moduldegradation.Logarithmisch;
            area.Jahr1.Value = 10;
            area.Verlust1.Value = 10;
            area.Jahr2.Value = 25;
            area.Verlust2.Value = 5;

            Assert.False(area.CheckData());
        }
    }

    /// <summary>Inverter page: the makers and inverters of the wiring table (stored procedure Parameter_fastDS2_InvGridCon).</summary>
    [Collection("program")]
    public class InverterPageTests
    {
        [Fact]
        public void WiringTableListsTheMakersAndInvertersOfTheDatabase()
        {
            ProgramEnvironment.Model();
            var area = new ModuleArea(Guid.NewGuid(), "Roof");
            using (var service = new PvModuleService())
            {
                area.Modul = service.GetPvModuleFromId(DBQuareTixDefaults.PvModule);
            }
            area.ModulanzahlDirekteEingabe.Value = 12;
            var table = new QuareTix.PV.Main.GUI.UserControls.ucVerschaltungsTabelle();

            var maker = table.CompanyList.Single(c => c.Name == "QuareTix");
            table.AddCompany(maker.Id, new ModuleAreaList { area });

            Assert.Equal(new[] { "Standard inverter 5 kW" }, table.NameListForCompany[maker.Id].Select(i => i.Name));
        }

        /// <summary>
        /// The automatic wiring's quality dialog (FormGuete, for more than one area) fills its efficiency bar by the share its
        /// points give (0.5 for half the 10 % loss limit) and writes it in percent, "50 %".
        /// </summary>
        [Fact]
        public void QualityDialogWritesItsBarsShareInPercent()
        {
            ProgramEnvironment.Model();
            // No sizing step: the sizing bar reads "keine Auswertung".
            var points = new QuareTix.PV.Main.Inverter.PunkteAnlagenWr { AbstandDim = 0 };
            using (var form = new QuareTix.PV.Main.GUI.FormGuete(new QuareTix.PV.Main.Inverter.AutomaticPvSystem { Wirkungsgradverlust = 0.05 }, points, false))
            {
                var bar = (PictureBox)form.Controls.Find("pictureBoxAnzTypen", true).Single();
                var expected = new System.Drawing.Bitmap(bar.Width, bar.Height);
                using (var g = System.Drawing.Graphics.FromImage(expected))
                using (var pen = new System.Drawing.Pen(ColorsPV.Instance.BordersMainMenuFonts))
                using (var fill = new System.Drawing.SolidBrush(ColorsPV.Instance.BorderAndHeaderWiring))
                using (var text = new System.Drawing.SolidBrush(ColorsPV.Instance.HeadersAndDiagram))
                {
                    g.Clear(System.Drawing.Color.White);
                    g.DrawRectangle(pen, 4, 0, bar.Width - 5, bar.Height - 1);
                    g.FillRectangle(fill, 5, 1, Convert.ToInt32(0.5 * (bar.Width - 6)), bar.Height - 2);
                    g.DrawString("50 %", QuareTix.Common.Forms.GuiConfig.Instance.SmallFont, text, new System.Drawing.PointF(35, 2));
                }
                var shown = (System.Drawing.Bitmap)bar.Image;
                Assert.True(Enumerable.Range(0, bar.Width * bar.Height).All(i => shown.GetPixel(i % bar.Width, i / bar.Width) == expected.GetPixel(i % bar.Width, i / bar.Width)));
            }
        }
    }

    /// <summary>Consumption page: a load profile from the consumption database, scaled to the chosen yearly total.</summary>
    [Collection("program")]
    public class ConsumptionPageTests
    {
        [Fact]
        public void ImportedProfileIsScaledToTheChosenYearlyConsumption()
        {
            ProgramEnvironment.Model();
            string file = Path.Combine(Path.GetTempPath(), "PagesTests", Guid.NewGuid() + ".csv");
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllLines(file, Enumerable.Range(0, 8760).Select(h => (h % 24 < 12 ? 0.5 : 1.5).ToString(System.Globalization.CultureInfo.CurrentCulture)));
            var import = new ConsumptionImportViewModel { Name = "Bakery", FileName = file };
            import.SelectedIntervall = import.Intervalls.IndexOf(60);
            new ConsumptionService().ImportCsvFile(import);
            Assert.Empty(import.ImportErrorMessges);
            var presenter = new VerbrauchOffGridPresenter();

            ProgramEnvironment.WithWindowsClosed("FormConsumptionSelection", () => presenter.StartImportSelectionDlg(import.Id, 4500));
            Consumption2Calc chosen = presenter.ValuesFromImportSelection();

            Assert.Equal(import.Id, chosen.Id);
            Assert.Equal(8760, chosen.Values.Count);
            Assert.Equal(4500, chosen.Values.JahreswertkWh);
        }

        [Fact]
        public void ProfileOfTheProjectFileWithANegativeValueCountIsRefused()
        {
            var cons = new Consumption2Calc { Id = Guid.NewGuid(), Name = "Office", NoOfDays = 365, Intervall = 60, NoOfValues = 2, Values = new Verbrauchsliste(false) { 1.0, 2.0 } };
            XElement xml = cons.Consumption2CalcToXml();
            Assert.Equal(new[] { 1.0, 2.0 }, xml.XmlToConsumption2Calc().Values.ToArray());

            xml.Element("values").Value = "-1";

            Assert.Throws<InvalidDataException>(() => xml.XmlToConsumption2Calc());
        }

        [Fact]
        public void QuarterHourProfileAddedToAnEmptyListKeepsItsMonths()
        {
            // January's 2976 quarter hours at 1000 W, the rest of the year 0.
            var quarterHours = new Verbrauchsliste(true, 35040) { IsLeapYear = true };
            for (int i = 0; i < 2976; i++)
            {
                quarterHours[i] = 1000;
            }

            Verbrauchsliste sum = new Verbrauchsliste(false) + quarterHours;

            Assert.Equal(35040, sum.NoOfValues);
            Assert.True(sum.IsLeapYear);
            Assert.Equal(2976 * 1000.0, sum.Monate[0]);
        }
    }

    /// <summary>3D page: the project data written for the 3D component, a session with its stand-in, and the page loaded without a 3D picture.</summary>
    [Collection("program")]
    public class Visual3DPageTests
    {
        [Fact]
        public void ThreeDSessionRunsOnTheProjectDataWrittenForIt()
        {
            ModelClass m = ProgramEnvironment.Model();
            m.ProjectData.Projekttitel.Value = "Barn roof";
            m.ProjectData.Projektnummer.Value = "P-17";

            int result = Visual3DViewLoader.Start3D(false, IntPtr.Zero);

            Assert.Equal(0, result);
            Assert.False(Visual3DViewLoader.Is3DLoaded());
            var written = Visual3DXmlReader.ReadXml<ProjektDaten_XML>(ConfigInfo.Visu3DProjDatenPath);
            Assert.Equal("Barn roof", written.Proj_DatenAllg.Proj_Bezeichnung);
            Assert.Equal("P-17", written.Proj_DatenAllg.Proj_Nr);
        }

        /// <summary>The 3D component's wiring names an inverter the database lacks: the database's inverter with as many trackers takes its place.</summary>
        [Fact]
        public void WiringWithAnInverterMissingFromTheDatabaseTakesTheDefaultInverter()
        {
            ProgramEnvironment.Model();
            Directory.CreateDirectory(ConfigInfo.Visu3DDir);
            File.WriteAllText(ConfigInfo.Visu3DImportModulflaechen, "<Modulverschaltung_PVSol><Verschaltung><TeilAnlage><AllgDaten><GUID_XML>"
                + Guid.NewGuid() + "</GUID_XML></AllgDaten><WechselRichter><AllgDaten><GUID_XML>" + Guid.NewGuid() + "</GUID_XML>"
                + "<HaeufigkeitGleicherElektrKnoten>1</HaeufigkeitGleicherElektrKnoten><HatLeistungsOptimierer>nein</HatLeistungsOptimierer>"
                + "<IndexGleicherElektrKnoten>1</IndexGleicherElektrKnoten></AllgDaten><MPP_Tracker><AllgDaten><GUID_XML /><Nummer>1</Nummer>"
                + "</AllgDaten></MPP_Tracker></WechselRichter></TeilAnlage></Verschaltung></Modulverschaltung_PVSol>");

            // The replacement then stops where any database product does when it goes into the project's save
            // list: at Company's hidden relationship names (README, What stays out), not at a missing inverter.
            Assert.IsType<ArgumentException>(Record.Exception(() => new Visual3DXmlReader().Read3DAndImportToWiring()).GetBaseException());
            Assert.True(QuareTix.PV.Main.Serialization.Load.InverterNotInDB);
            File.Delete(ConfigInfo.Visu3DImportModulflaechen);
        }

        [Fact]
        public void PageLoadsWithTheNoPictureTextOnTheProjectPicture()
        {
            ProgramEnvironment.ModelWithWiredModuleArea();
            var page = new QuareTix.PV.Main.GUI.uc3DVisualization("3D") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();

                page.LoadPage();

                var picture = (System.Drawing.Bitmap)page.Controls.Find("picProject", true).Cast<Infragistics.Win.UltraWinEditors.UltraPictureBox>().Single().DefaultImage;
                // The text is drawn from y = 300 on the blank image.
                Assert.Contains(Enumerable.Range(300, 100), y => Enumerable.Range(0, picture.Width).Any(x => picture.GetPixel(x, y).A != 0));
            }
        }
    }

    /// <summary>Additional generator page: loaded with a generator, its editor shows the generator current, limited to five times the continuous current.</summary>
    [Collection("program")]
    public class GeneratorPageTests
    {
        [Fact]
        public void PageShowsTheGeneratorCurrent()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.ZusatzgeneratorData.Parameter = new GeneratorDb2Calc { Name = "Test generator", AC_RatedPower = 5, AC_RatedVoltage = 230, NumberOfPhases = 1 };
            var page = new QuareTix.PV.Main.GUI.ucZusatzgenerator("Generator") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();

                // LoadPage stops after the current, at the start settings (ucPrioritaet): their bindings name
                // their properties with hidden strings (README, What stays out).
                Assert.IsType<ArgumentException>(Record.Exception(() => page.LoadPage()));

                var editor = page.Controls.Find("neSollstromGeneratorAuswahl", true).Cast<Infragistics.Win.UltraWinEditors.UltraNumericEditor>().Single();
                Assert.Equal(21.7, editor.Value);
                Assert.Equal(108.5, editor.MaxValue);
            }
        }

        /// <summary>The unit selection opened and closed without a choice keeps the generator current the user entered.</summary>
        [Fact]
        public void SelectionClosedWithoutAChoiceKeepsTheEnteredCurrent()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.ZusatzgeneratorData.Parameter = new GeneratorDb2Calc { Name = "Test generator", AC_RatedPower = 5, AC_RatedVoltage = 230, NumberOfPhases = 1 };
            var page = new QuareTix.PV.Main.GUI.ucZusatzgenerator("Generator") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            using (var timer = new Timer { Interval = 300 })
            {
                form.Controls.Add(page);
                form.Show();
                Record.Exception(() => page.LoadPage());
                var editor = page.Controls.Find("neSollstromGeneratorAuswahl", true).Cast<Infragistics.Win.UltraWinEditors.UltraNumericEditor>().Single();
                editor.Value = 30.0;
                timer.Tick += (sender, e) =>
                {
                    var selection = Application.OpenForms.OfType<QuareTix.PV.Main.GUI.FormProduct>().SingleOrDefault();
                    if (selection == null) return;
                    timer.Stop();
                    selection.Close();
                };
                timer.Start();

                ((Button)page.Controls.Find("buttonGeneratorAuswahlWechseln", true).Single()).PerformClick();

                Assert.Equal(30.0, m.ZusatzgeneratorData.Generatorstrom.Value);
                Assert.Equal(30.0, editor.Value);
            }
        }
    }

    /// <summary>Results page, built once by the workflow and loaded on each visit, on the results of a simulated plant.</summary>
    [Collection("program")]
    public class ResultsPageTests
    {
        [Fact]
        public void ResultsWithoutFinancialAnalysisHideTheSystemBox()
        {
            OnResultsPage((m, page) =>
            {
                m.SystemData.WithFinancialAnalysis = false;
                page.LoadPage();

                Assert.False(page.Controls.Find("ultraGroupBox2", true).Single().Visible);
            });
        }

        /// <summary>Results shown without financial analysis, then again with it: the system box and the designer's places come back.</summary>
        [Fact]
        public void ResultsWithFinancialAnalysisAfterOnesWithoutShowTheSystemBox()
        {
            OnResultsPage((m, page) =>
            {
                m.SystemData.WithFinancialAnalysis = false;
                page.LoadPage();

                m.SystemData.WithFinancialAnalysis = true;
                page.LoadPage();

                var groups = (TableLayoutPanel)page.Controls.Find("tableLayoutPanelGroups", true).Single();
                var environment = (TableLayoutPanel)page.Controls.Find("tableLayoutPanelEnvironment", true).Single();
                Assert.True(page.Controls.Find("ultraGroupBox2", true).Single().Visible);
                Assert.Equal(new[] { new TableLayoutPanelCellPosition(1, 0), new TableLayoutPanelCellPosition(0, 1) },
                    new[] { "ultraGroupBox3", "ultraGroupBox4" }.Select(name => groups.GetCellPosition(groups.Controls[name])));
                Assert.Equal(2, groups.GetColumnSpan(groups.Controls["ultraGroupBox4"]));
                Assert.Equal(new[] { new TableLayoutPanelCellPosition(3, 0), new TableLayoutPanelCellPosition(4, 0) },
                    new[] { "lblCF", "lblSPA" }.Select(name => environment.GetCellPosition(environment.Controls[name])));
                Assert.Equal(new[] { 5, 1 }, new[] { environment.ColumnCount, environment.RowCount });
            });
        }

        /// <summary>Runs the job on a shown results page, with the results of one module area and one inverter; the model's results and financial analysis are put back afterwards.</summary>
        private static void OnResultsPage(Action<ModelClass, QuareTix.PV.Main.GUI.ucResults> job)
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            bool financial = m.SystemData.WithFinancialAnalysis;
            var results = m.Result.SimulationResults;
            m.Result.SimulationResults = new QuareTix.PV.Main.Simulation.SimulationResults { ModelString = "Model" };
            m.Result.SimulationResults.EnergiebilanzResultsPVFields.Add(new QuareTix.PV.Main.Simulation.EnergiebilanzResultsPVFeld());
            m.Result.SimulationResults.EnergiebilanzResultsVerschaltungen.Add(new QuareTix.PV.Main.Simulation.EnergiebilanzResultsVerschaltung());
            m.Result.SimulationResults.EnergiebilanzResultsWrs.Add(new QuareTix.PV.Main.Simulation.EnergiebilanzResultsWr());
            m.Result.SimulationResults.ResultsPVModule.Add(new QuareTix.PV.Main.Simulation.PVModuleResult());
            m.Result.SimulationResults.InverterResults.Add(new QuareTix.PV.Main.Simulation.InverterResult());
            try
            {
                using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
                {
                    var page = new QuareTix.PV.Main.GUI.ucResults("Results") { Dock = DockStyle.Fill };
                    form.Controls.Add(page);
                    form.Show();
                    job(m, page);
                }
            }
            finally
            {
                m.SystemData.WithFinancialAnalysis = financial;
                m.Result.SimulationResults = results;
            }
        }
    }

    /// <summary>
    /// Battery system page: its fast selection (stored procedure Parameter_fastDS2_PvBatterySystem) preselects the
    /// shipped database's default system; choosing it hands the system's values and battery to the model.
    /// </summary>
    [Collection("program")]
    public class BatterySystemPageTests
    {
        [Fact]
        public void PageSelectsTheDefaultSystemAndChoosingItTakesItsBattery()
        {
            // The page's error check reads the plant's inverter.
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            var page = new QuareTix.PV.Main.GUI.ucBatterySystem("Batteriesystem") { Dock = DockStyle.Fill };
            // The status panel the program gives its pages (Program.RunMainWindow).
            page.StatusInterface = new StatusPanel(ProgramEnvironment.StatusReporter());
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();

                page.LoadPage();

                var selection = page.Controls.Find("UserControlBatSystemSelection", true).Cast<IDbEditView<DbFastselectionViewModel>>().Single().ViewModel;
                Assert.Equal(DBQuareTixDefaults.BatSystem, selection.SelectedDataset2Id);
                Assert.Equal("QuareTix", selection.FilteredDatasets1[selection.SelectedDataset1Id]);
                // As the model box does when the user picks the system.
                selection.OnAvailableDatsets2Changed.Execute(null);
                Assert.Equal("Standard battery system 2 kW", m.BatterySystem.SystemName.Value);
                Assert.Equal(2000, m.BatterySystem.NominalPower.Value);
                Assert.Equal(DBQuareTixDefaults.Bat, m.BatterySystem.BatteryType.ID);
                Assert.Equal(2, m.BatterySystem.NumberOfBatteriesInSeries);
            }
        }
    }

    /// <summary>Cable page: loaded with a module area wired to an inverter, its sections show that plant's cables.</summary>
    [Collection("program")]
    public class CablePageTests
    {
        [Fact]
        public void PageLoadsItsSectionsForThePlant()
        {
            ProgramEnvironment.ModelWithWiredModuleArea();
            var page = new QuareTix.PV.Main.GUI.ucCable("Kabel") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();

                page.LoadPage();

                Assert.True(page.Data.ErweiterungDerKabel.Count > 0);
                Assert.NotEmpty(page.Controls.Find("comboBoxKabelQuerschnitt", true).Cast<ComboBox>().Where(c => c.Items.Count > 0));
            }
        }

        /// <summary>
        /// In power-flow mode the AC length ("Von WR zum Netz") takes the number typed into it when the focus leaves it,
        /// by Tab or by a click into the strand length: the AC cable's length and its loss line follow.
        /// </summary>
        [Fact]
        public void TypedAcLengthIsTakenWhenTheFocusLeavesByTabOrClick()
        {
            ProgramEnvironment.ModelWithWiredModuleArea().ACNetz.IsGesamtverlust = false;
            var page = new QuareTix.PV.Main.GUI.ucCable("Kabel") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();
                page.LoadPage();
                var ac = page.Controls.Find("ucACLeitung", true).Cast<QuareTix.PV.Main.GUI.ucCableACLeitung>().Single().ucKabelEigenschaften;
                var strand = page.Controls.Find("ucCableStrangleitungen", true).Cast<QuareTix.PV.Main.GUI.ucCableStrangleitungen>().Single().ucKabelEigenschaften;
                var cable = page.Data.ErweiterungDerKabel[0].Model;
                string loss = ac.labelKabelVerlust.Text;

                // Tab, as the editor's user control handles it (ContainerControl.ProcessTabKey).
                XWindows.Type(ac.uNEKabelLänge, "40");
                Assert.True(ac.SelectNextControl(ac.uNEKabelLänge, true, true, true, false));

                Assert.Equal(40, cable.KabellaengeAc.Value);
                Assert.NotEqual(loss, loss = ac.labelKabelVerlust.Text);

                XWindows.Type(ac.uNEKabelLänge, "30");
                XWindows.Click(strand.uNEKabelLänge.Handle, 10, 10);
                DoEvents();

                Assert.True(strand.uNEKabelLänge.Focused);
                Assert.Equal(30, cable.KabellaengeAc.Value);
                Assert.NotEqual(loss, ac.labelKabelVerlust.Text);
            }
        }

        /// <summary>With the losses given as one total, a total typed in percent (2 %) and left with Tab is held as the fraction.</summary>
        [Fact]
        public void TypedTotalLossIsTakenAsAFraction()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.ACNetz.IsGesamtverlust = true;
            var page = new QuareTix.PV.Main.GUI.ucCable("Kabel") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();
                page.LoadPage();
                var editor = page.Controls.Find("umGesamtverlust", true).Single();

                XWindows.Type(editor, "2");
                Assert.True(page.SelectNextControl(editor, true, true, true, true));

                Assert.Equal(0.02, m.ACNetz.Gesamtverlust.Value, 6);
            }
        }

        private static void DoEvents()
        {
            for (int i = 0; i < 10; i++)
            {
                System.Threading.Thread.Sleep(50);
                Application.DoEvents();
            }
        }
    }

    /// <summary>
    /// Off-grid cluster configuration (FormClusterkonfig): its inverter step lists the shipped database's battery inverter for the
    /// consumption peak; its battery step shows the model's autonomy time and design period, takes their edits and opens the battery list.
    /// </summary>
    [Collection("program")]
    public class ClusterConfigurationTests
    {
        [Fact]
        public void BatteryStepShowsAndEditsAutonomyTimeAndDesignPeriod()
        {
            ModelClass m = ProgramEnvironment.Model();
            m.Clusterkonfiguration.SollAutonomieZeit.Value = 3;
            m.Clusterkonfiguration.Auslegungsfenster.Value = 4;
            var inverter = new BatterieInvDb2Calc { Name = "Test battery inverter" };
            // As FormClusterkonfig builds it, with the inverter step's choice; its controller is used only by the calculation button.
            var step = new QuareTix.PV.Main.GUI.ucBatterieAuswahl(null, new System.Collections.Generic.List<Cluster.Cluster> { new Cluster.Cluster(1, inverter, 1, 1, null, 1, 1) }, m.Clusterkonfiguration);
            using (var form = new Form { ClientSize = new System.Drawing.Size(800, 600) })
            {
                form.Controls.Add(step);
                form.Show();
                var autonomy = (Infragistics.Win.UltraWinEditors.UltraNumericEditor)step.Controls.Find("numAutonomyTime", true).Single();
                var period = (ComboBox)step.Controls.Find("cmbDesignPeriod", true).Single();
                Assert.Equal(3.0, autonomy.Value);
                Assert.Equal(4, period.SelectedIndex);

                autonomy.Focus();
                autonomy.Text = "5";
                period.Focus();
                period.SelectedIndex = 1;
                autonomy.Focus();

                Assert.Equal(5.0, m.Clusterkonfiguration.SollAutonomieZeit.Value);
                Assert.Equal(1, m.Clusterkonfiguration.Auslegungsfenster.Value);
            }
        }

        [Fact]
        public void InverterStepListsTheShippedBatteryInverterAndOkGoesToTheBatteryStep()
        {
            ModelClass m = ProgramEnvironment.Model();
            // A peak of 1.5 kW for one hour a day over 50 W; the plain model's grid is 230 V with three phases.
            var profile = new Verbrauchsliste(false);
            profile.AddRange(Enumerable.Range(0, 8760).Select(h => h % 24 == 19 ? 1500.0 : 50.0));
            m.VerbrauchData.KeinPrio.Lastprofil = profile;
            // As ucClusterkonfiguration's battery inverter button opens it.
            using (var dialog = new QuareTix.PV.Main.GUI.FormClusterkonfig(new Cluster.ClustersPresenter(m.Clusterkonfiguration), m.Clusterkonfiguration))
            {
                dialog.Show();
                var page = dialog.Controls.Find("EigeneVerschaltungPage", true).Single();
                var step = (QuareTix.PV.Main.GUI.ucBatteriewechselrichterAuswahl)page.Controls[0];

                // The step's one button determines the configurations.
                step.Controls.OfType<Button>().Single().PerformClick();
                var configuration = step.SelectedInvConfig.Single();
                Assert.Equal("Standard battery inverter 2 kW", configuration.WRType.Name);
                // One per phase.
                Assert.Equal(3, configuration.AnzahlWR);
                // The list shows the configuration once: one wiring box per cluster, under its header row with the total
                // power (3 × the 60-minute 2.25 kW for a one-hour peak), no autonomy time without a battery, and 1 cluster.
                var entry = step.Controls.Find("PanelClusterSel", true).Single();
                Func<Control, System.Collections.Generic.IEnumerable<Control>> inside = null;
                inside = c => c.Controls.Cast<Control>().SelectMany(x => inside(x).Concat(new[] { x }));
                Assert.Single(inside(entry).OfType<QuareTix.PV.Main.GUI.BidiInvClusterWiring>());
                var header = entry.Controls.OfType<QuareTix.PV.Main.GUI.BidiInvHeaderBox>().Single();
                Assert.Equal(new[] { string.Format("{0} kW", 6.8), "", "1", "" }, header.Controls.Cast<Control>().Select(c => c.Text));

                // OK reads "next" (">") on the inverter step, where it goes on, and "OK" on the battery step, which it closes.
                var ok = (Button)dialog.Controls.Find("okButton", true).Single();
                Assert.Equal(">", ok.Text);
                ok.PerformClick();
                Assert.Same(step.SelectedInvConfig, ((QuareTix.PV.Main.GUI.ucBatterieAuswahl)page.Controls[0]).InverterConfig);
                Assert.Equal("OK", ok.Text);
            }
        }

        [Fact]
        public void BatteryStepOpensTheBatteryListWithItsSelectionColumn()
        {
            ModelClass m = ProgramEnvironment.Model();
            // No battery chosen before: the list closed without a choice leaves none.
            IniObj.Instance.LastBatIDs.Clear();
            var inverter = new BatterieInvDb2Calc { Name = "Test battery inverter" };
            var step = new QuareTix.PV.Main.GUI.ucBatterieAuswahl(null, new System.Collections.Generic.List<Cluster.Cluster> { new Cluster.Cluster(1, inverter, 1, 1, null, 1, 1) }, m.Clusterkonfiguration);
            string[] columns = null;
            using (var form = new Form { ClientSize = new System.Drawing.Size(800, 600) })
            using (var timer = new Timer { Interval = 300 })
            {
                form.Controls.Add(step);
                form.Show();
                timer.Tick += (sender, e) =>
                {
                    foreach (Form list in Application.OpenForms.OfType<QuareTix.PV.Main.GUI.FormProduct>().ToList())
                    {
                        var grid = (Infragistics.Win.UltraWinGrid.UltraGrid)list.Controls.Find("GridGridBetreiber", true).Single();
                        columns = grid.DisplayLayout.Bands[0].Columns.Where(c => !c.Hidden).OrderBy(c => c.Header.VisiblePosition).Select(c => c.Key).ToArray();
                        list.Close();
                    }
                };
                timer.Start();

                // "Batterien auswählen"
                ((Button)step.Controls.Find("btnSelectBatteries", true).Single()).PerformClick();
            }
            // The product table's check box column (DBProductPresenter) comes first.
            Assert.Equal("SelectionDS", columns[0]);
        }

        /// <summary>
        /// The remembered 12 V battery doesn't fit a 30 V battery inverter: OK in the battery list returns no battery, and the
        /// step's label then tells the same as its calculation, that none is selected.
        /// </summary>
        [Fact]
        public void BatteryStepLabelAgreesWithTheCalculationWhenTheListReturnsNoBattery()
        {
            ModelClass m = ProgramEnvironment.Model();
            IniObj.Instance.LastBatIDs = new System.Collections.Generic.List<Guid> { new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05") };
            var inverter = new BatterieInvDb2Calc { Name = "Test battery inverter", Batt_RatedInputVoltage = 30 };
            var step = new QuareTix.PV.Main.GUI.ucBatterieAuswahl(null, new System.Collections.Generic.List<Cluster.Cluster> { new Cluster.Cluster(1, inverter, 1, 1, null, 1, 1) }, m.Clusterkonfiguration);
            using (var form = new Form { ClientSize = new System.Drawing.Size(800, 600) })
            using (var timer = new Timer { Interval = 300 })
            {
                form.Controls.Add(step);
                form.Show();
                var label = step.Controls.Find("labelSelectedBatteries", true).Single();
                Assert.Equal("1 Batteriemodell ausgewählt", label.Text);
                timer.Tick += (sender, e) =>
                {
                    foreach (Form list in Application.OpenForms.OfType<QuareTix.PV.Main.GUI.FormProduct>().ToList())
                    {
                        ((Button)list.Controls.Find("btnOK", true).Single()).PerformClick();
                    }
                };
                timer.Start();

                ((Button)step.Controls.Find("btnSelectBatteries", true).Single()).PerformClick();
                timer.Stop();

                Assert.Equal("0 Batteriemodelle ausgewählt", label.Text);
            }
        }
    }

    /// <summary>Economy page: the feed-in tariff grid shows the tariff's period of use, and an edited start moves its end.</summary>
    [Collection("program")]
    public class EconomyPageTests
    {
        [Fact]
        public void TariffGridShowsTheEditedStartAndTheEndItGives()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            m.EconomyModel.SetTariffGueltigkeitAsInebtriebnahmeDatum = false;
            var tariff = m.ProductionTariffList.ProductionTariffModels[0];
            var page = new QuareTix.PV.Main.GUI.ucEconomy("Economy") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();
                page.LoadPage();
                var grid = (DataGridView)page.Controls.Find("dgvProductionTariffs", true).Single();
                Assert.Equal(new object[] { tariff.InUseFrom, tariff.InUseUntil }, new[] { grid.Rows[0].Cells[1].Value, grid.Rows[0].Cells[2].Value });

                // The user clicks the "valid from" cell, types a date and clicks the tariff name.
                Click(grid, 1);
                grid.EditingControl.Text = new DateTime(2027, 3, 15).ToShortDateString();
                Click(grid, 0);

                Assert.Equal(new DateTime(2027, 3, 15), tariff.InUseFrom);
                // A German feed-in tariff is paid for 20 years and to the end of the year.
                Assert.Equal(new object[] { new DateTime(2027, 3, 15), new DateTime(2047, 12, 31) }, new[] { grid.Rows[0].Cells[1].Value, grid.Rows[0].Cells[2].Value });
            }
        }

        /// <summary>Off-grid economy page (as the workflow registry builds it): a longer period raises the components' cost over the period and the total.</summary>
        [Fact]
        public void OffGridPageTakesALongerPeriodIntoTheCostsOverIt()
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            // The test module's unit price and service life, entered earlier in the page's component table.
            m.EconomyOffGridModel.ProdukteMitPreis = new System.Collections.Generic.List<ProduktMitPreis> { new ProduktMitPreis(TypeOfProduct.PvModule, "Test module", 200, 20) };
            var page = new QuareTix.PV.Main.GUI.ucEconomyOffGrid("Wirtschaftlichkeit") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            {
                form.Controls.Add(page);
                form.Show();
                page.LoadPage();
                var grid = page.Controls.OfType<DataGridView>().Single();
                var inputs = page.Controls.OfType<TableLayoutPanel>().Single();
                var period = inputs.Controls.OfType<NumericUpDown>().First();
                Assert.Equal(2400.0, grid.Rows[0].Cells[7].Value);

                // Mono's editor takes the typed period at once.
                period.Focus();
                period.Text = "25";

                Assert.Equal(25, m.EconomyOffGridModel.Betrachtungszeitraum.Value);
                // The 12 modules of 20 years' service life are bought twice in 25 years.
                Assert.Equal(4800.0, grid.Rows[0].Cells[7].Value);
                Assert.Equal(4800.0.ToCurrencyString(), inputs.Controls[17].Text);
            }
        }

        private static void Click(DataGridView grid, int column)
        {
            var cell = grid.GetCellDisplayRectangle(column, 0, false);
            XWindows.Click(grid.Handle, cell.X + 5, cell.Y + 5);
            for (int i = 0; i < 10; i++)
            {
                Application.DoEvents();
            }
        }
    }

    /// <summary>
    /// Economy page, "Tarif hinzufügen": in the feed-in tariff list (PVDBViewLoader.LoadProductionTarifView) the user chooses a tariff
    /// and presses OK; the page's grid shows the tariff and the project's save list holds its XML (Save.AddDbTariffToSaveXmlList)
    /// with its utility company, state and countries.
    /// </summary>
    [Collection("program")]
    public class EconomyTariffChoiceTests
    {
        [Fact]
        public void DefaultFeedInTariffChosenWithOkIsShownAndKeptForTheProject()
        {
            // The user clicks the list's only row, the shipped database's default tariff.
            ChooseTariff(list =>
            {
                var items = (DataGridView)list.Controls.Find("gridItems", true).Single();
                var row = items.GetRowDisplayRectangle(0, false);
                XWindows.Click(items.Handle, row.X + row.Width / 2, row.Y + row.Height / 2);
                for (int i = 0; i < 10; i++) Application.DoEvents();
            }, "Standard feed-in tariff");
        }

        [Fact]
        public void FeedInTariffMadeInTheListIsChosenWithOk()
        {
            try
            {
                // New, a name and Germany, the one band the window gives, Save: the list selects the new tariff.
                ChooseTariff(list =>
                {
                    using (var timer = new Timer { Interval = 300 })
                    {
                        timer.Tick += (sender, e) =>
                        {
                            var editor = Application.OpenForms.OfType<QuareTix.PV.Main.GUI.FormProductionTariff>().SingleOrDefault();
                            if (editor == null) return;
                            timer.Stop();
                            editor.Controls.Find("textBoxName", true)[0].Text = "Zweiter Tarif";
                            var country = (ComboBox)editor.Controls.Find("comboBoxCountry", true)[0];
                            country.SelectedIndex = country.FindStringExact("Deutschland");
                            ((Button)editor.Controls.Find("buttonSave", true)[0]).PerformClick();
                        };
                        timer.Start();
                        ((ToolStrip)list.Controls.Find("toolStripGrid", true)[0]).Items["toolBtnNew"].PerformClick();
                    }
                }, "Zweiter Tarif");
            }
            finally
            {
                using (var context = QuareTix.PV.IoC.IoCFactory.Resolve<PvDbContext>())
                {
                    var service = new TariffService(context);
                    foreach (var id in context.Tariffs.Where(t => t.Name == "Zweiter Tarif").Select(t => t.ID).ToList())
                        service.DeleteObject(id);
                }
            }
        }

        /// <summary>
        /// Plays the user in the list that "Tarif hinzufügen" opens, then presses OK if it is enabled (else the list is cancelled);
        /// checks the page's last tariff and the shape of its XML in the project's save list.
        /// </summary>
        private static void ChooseTariff(Action<Form> choose, string name)
        {
            ModelClass m = ProgramEnvironment.ModelWithWiredModuleArea();
            var tariffs = m.ProductionTariffList.ProductionTariffModels.ToList();
            var page = new QuareTix.PV.Main.GUI.ucEconomy("Economy") { Dock = DockStyle.Fill };
            using (var form = new Form { ClientSize = new System.Drawing.Size(1000, 700) })
            using (var timer = new Timer { Interval = 300 })
            {
                form.Controls.Add(page);
                form.Show();
                page.LoadPage();
                timer.Tick += (sender, e) =>
                {
                    var list = Application.OpenForms.OfType<QuareTix.PV.Main.GUI.FormListableItem>().SingleOrDefault();
                    if (list == null) return;
                    timer.Stop();
                    choose(list);
                    var ok = (Button)list.Controls.Find("btnOk", true).Single();
                    if (!ok.Enabled) { list.Close(); return; }
                    ok.PerformClick();
                };
                timer.Start();
                try
                {
                    ((Button)page.Controls.Find("buttonAddTariff", true).Single()).PerformClick();

                    var grid = (DataGridView)page.Controls.Find("dgvProductionTariffs", true).Single();
                    Assert.Equal(name, grid.Rows.Cast<DataGridViewRow>().Last().Cells[0].Value);
                    XElement xml = QuareTix.PV.Main.Serialization.Save.DbElements[m.ProductionTariffList.ProductionTariffModels.Last().ID];
                    Assert.Equal(new[] { "Tariff", "UtilityCompany", "State", "Country", "Country", "Country", "TariffConcept", "TariffRangeValue" }, xml.Elements().Select(x => x.Name.LocalName));
                }
                finally
                {
                    m.ProductionTariffList.ProductionTariffModels = tariffs;
                }
            }
        }
    }
}
