using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.Main.Units;
using QuareTix.PV.Main.Visual3D;
using QuareTix.PV.Serialization;
using Xunit;

namespace QuareTix.PV.Main.ProjectFiles.Tests
{
    /// <summary>
    /// New, save and open of a project file, started behind the licence check the way the
    /// program's Main prepares its environment (configuration, folders, template, units, database).
    /// </summary>
    public class ProjectFileTests
    {
        private static readonly object Gate = new object();
        private static bool started;

        public ProjectFileTests()
        {
            lock (Gate)
            {
                if (started)
                    return;
                // The program's exe.config registers the database provider; the tests' config does not.
                System.Data.SqlServerCe.SqlCeProviderFactory.Register();
                var config = new ConfigController();
                config.SetProgramValues();
                config.AdaptTempPathes(Path.Combine(Path.GetTempPath(), "ProjectFileTests"));
                config.SetConfigValues();
                Assert.True(config.CheckAllDocumentsExists());
                config.SetDefaultTemplatePath();
                UnitConvert.Repository = new UnitConverterRepository(ConfigInfo.UnitConverterData);
                UnitSystems.CurrentSystemId = UnitSystems.Systems[0].ID;
                DbInitializer.GetInstance().InitializeDB();
                Load.WithMessageBox = false;
                Load.Synchronise = false;
                started = true;
            }
        }

        /// <summary>
        /// New (and Open, which loads the regional template first) stays out: the template's module area
        /// takes the default PV module, whose Company.LocalizedCompanyNames the product serializer can't
        /// read (README: What stays out, PV core). A plant without products can be held: the project as
        /// NewProject creates it, switched to 3D on the system page, which discards the planning.
        /// </summary>
        [Fact]
        public void SavedProjectOpensAgainWithTheSameValues()
        {
            ModelClass m = ModelClass.Instance;
            m.SystemData.ID = "112";
            new Visual3DXmlReader().Read3DAndImportToPVSOL();
            m.ProjectData.Projekttitel.Value = "Roof south";
            m.ProjectData.KundenAdresse.City.Value = "Wattens";
            m.ACNetz.NetzSpannung.Value = 400;
            string file = NewFileName();
            Save.SaveProject(file);

            m.ProjectData.Projekttitel.Value = "Roof north";
            m.ProjectData.KundenAdresse.City.Value = "Hall";
            m.ACNetz.NetzSpannung.Value = 230;
            Assert.True(LoadFile.TestIfCanLoad(file));
            Load.LoadProject(file);

            m = ModelClass.Instance;
            Assert.Equal("112", m.SystemData.ID);
            Assert.Empty(m.PVModule.Modulfelder);
            Assert.True(m.Visual3DModel.LeereAnlage);
            Assert.Equal("Roof south", m.ProjectData.Projekttitel.Value);
            Assert.Equal("Wattens", m.ProjectData.KundenAdresse.City.Value);
            Assert.Equal(400, m.ACNetz.NetzSpannung.Value);
        }

        /// <summary>The AC grid dialog's "save as default" and "load default" (user defaults archive).</summary>
        [Fact]
        public void GridValuesSavedAsDefaultAreLoadedAsDefault()
        {
            new ConfigController().ForceCopyDefaultFile();
            var grid = new ACNetzModel();
            grid.NetzSpannung.Value = 277;
            ModelClass.Instance.ReCalcNetz(grid);

            var loaded = new ACNetzModel();
            ModelClass.Instance.SetStandardParam(loaded);
            Assert.Equal(277, loaded.NetzSpannung.Value);
        }

        /// <summary>
        /// The user defaults a new off-grid project takes (ModelClass.NewProject calls Serializer.LoadProjekt; New
        /// stays out, see above): off-grid defaults saved without a cluster leave the project's clusters as they are,
        /// and the consumption priorities are still taken.
        /// </summary>
        [Fact]
        public void OffGridDefaultsWithoutAClusterStillGiveThePriorities()
        {
            new ConfigController().ForceCopyDefaultFile();
            var serializer = typeof(ModelClass).Assembly.GetType("QuareTix.PV.Main.Serialization.Serializer");
            var defaults = (OffGridData)serializer.GetMethod("GetOffGridDefault", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            defaults.ClustersData.Cluster = new ClusterType[0];
            defaults.Verbrauch.Prio1.SOC1 = "45";
            typeof(ModelClass).Assembly.GetType("QuareTix.PV.Main.Serialization.DefaultValuesWriter")
                .GetMethod("SaveOffGridDefaults").Invoke(null, new object[] { defaults });
            ModelClass m = ModelClass.Instance;
            string systemId = m.SystemData.ID;
            m.SystemData.ID = "221";
            try
            {
                Assert.NotEmpty(m.Clusterkonfiguration.Clusters);
                serializer.GetMethod("LoadProjekt").Invoke(null, new object[] { m });

                Assert.Equal(45, m.VerbrauchData.Prio1.Prio.SOC1.Value);
            }
            finally
            {
                m.SystemData.ID = systemId;
                new ConfigController().ForceCopyDefaultFile();
            }
        }

        /// <summary>The off-grid defaults after the regional settings deleted the user defaults archive: the factory ones.</summary>
        [Fact]
        public void OffGridDefaultsAreReadWhenTheUserDefaultsAreMissing()
        {
            File.Delete(ConfigInfo.DefaultValuesUserPath);
            var serializer = typeof(ModelClass).Assembly.GetType("QuareTix.PV.Main.Serialization.Serializer");

            var defaults = (OffGridData)serializer.GetMethod("GetOffGridDefault", BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, null);
            Assert.NotNull(defaults.Verbrauch.Prio1);
        }

        /// <summary>
        /// An older-edition archive that the converter (Pvsoldll) can't convert is not imported: result 0,
        /// the open project stays.
        /// </summary>
        [Fact]
        public void OlderEditionArchiveTheConverterRefusesIsNotImported()
        {
            ModelClass.Instance.ProjectData.Projekttitel.Value = "Roof east";
            string file = Path.ChangeExtension(NewFileName(), ".import");
            using (ZipArchive zip = ZipFile.Open(file, ZipArchiveMode.Create))
            using (var writer = new StreamWriter(zip.CreateEntry("project.dat").Open()))
                writer.Write("older edition");

            Assert.Equal(0, Load.ImportPvsolProject(file));
            Assert.Equal("Roof east", ModelClass.Instance.ProjectData.Projekttitel.Value);
        }

        /// <summary>Below version 3 the program refuses the file; above its own version it is too new.</summary>
        [Theory]
        [InlineData(2.0)]
        [InlineData(9.0)]
        public void ProjectOfAnotherFileVersionIsRefused(double version)
        {
            string file = ProjectFileOfVersion(version);

            Assert.False(WithMessageBoxesClosed(() => LoadFile.TestIfCanLoad(file)));
        }

        [Fact]
        public void ProjectHeldOpenByAnotherWriterIsNotOpened()
        {
            // A file of the program's own version, written without a product: a saved new project
            // can't be had here (see SavedProjectOpensAgainWithTheSameValues), nor any project file
            // before the plant is emptied.
            string file = ProjectFileOfVersion(ProgramInfo.FileVersion);

            using (new FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
                Assert.False(WithMessageBoxesClosed(() => LoadFile.TestIfCanLoad(file)));
            Assert.True(LoadFile.TestIfCanLoad(file));
        }

        [Fact]
        public void CheckingAProjectLeavesNoUnzippedCopyBehind()
        {
            string file = ProjectFileOfVersion(ProgramInfo.FileVersion);
            string tempParent = Directory.GetParent(ConfigInfo.TempDir).FullName;
            int folders = Directory.GetDirectories(tempParent).Length;

            Assert.True(LoadFile.TestIfCanLoad(file));
            Assert.Equal(folders, Directory.GetDirectories(tempParent).Length);
        }

        /// <summary>A project file (zip) holding only the project XML with the given file version.</summary>
        private static string ProjectFileOfVersion(double version)
        {
            string file = NewFileName();
            var data = new PVData
            {
                Applikation = ProgramInfo.ProgrammId,
                Versionsnummer = version,
                AnlagenTyp = new PVDataAnlagenTyp { SystemType = "032" }
            };
            using (ZipArchive zip = ZipFile.Open(file, ZipArchiveMode.Create))
            using (var writer = new StreamWriter(zip.CreateEntry(Path.GetFileName(ConfigInfo.ProjectPath)).Open()))
                new XmlSerializer(typeof(PVData)).Serialize(writer, data);
            return file;
        }

        private static string NewFileName()
        {
            string dir = Path.Combine(Path.GetTempPath(), "ProjectFileTests", "Projects");
            Directory.CreateDirectory(dir);
            return Path.Combine(dir, Guid.NewGuid().ToString("N") + ".project");
        }

        /// <summary>Closes the message boxes the call shows, so that it does not wait for a user.</summary>
        private static T WithMessageBoxesClosed<T>(Func<T> call)
        {
            using (var timer = new Timer { Interval = 200 })
            {
                timer.Tick += (sender, e) =>
                {
                    foreach (Form form in Application.OpenForms.Cast<Form>().ToList())
                        form.Close();
                };
                timer.Start();
                return call();
            }
        }
    }
}
