using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Windows.Forms;
using System.Xml.Serialization;
using QuareTix.Common.UnitConversion;
using QuareTix.Common.UnitConversion.Internal;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Serialization;
using QuareTix.PV.Main.Units;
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

        [Fact(Skip = "A new project puts the template's PV module into the project (Load.LoadPvModulData -> Save.AddDbEntryToSaveXmlList -> DBEntitySerializer.Products_PVModuleToXML), which reads Company.LocalizedCompanyNames, whose EF relationship name is a hidden string (README: What stays out, PV core)")]
        public void SavedProjectOpensAgainWithTheSameValues()
        {
            ModelClass.NewProject();
            ModelClass m = ModelClass.Instance;
            m.ProjectData.Projekttitel.Value = "Roof south";
            m.ProjectData.KundenAdresse.City.Value = "Wattens";
            m.ACNetz.NetzSpannung.Value = 400;
            m.InverterData.Verschaltungsgrenzen.Schieflast.Value = 5.5;
            m.InverterData.Verschaltungsgrenzen.IstSchieflast = false;
            string file = NewFileName();
            Save.SaveProject(file);

            ModelClass.NewProject();
            Assert.NotEqual("Roof south", ModelClass.Instance.ProjectData.Projekttitel.Value);
            Assert.True(LoadFile.TestIfCanLoad(file));
            Load.LoadProject(file);

            m = ModelClass.Instance;
            Assert.Equal("Roof south", m.ProjectData.Projekttitel.Value);
            Assert.Equal("Wattens", m.ProjectData.KundenAdresse.City.Value);
            Assert.Equal(400, m.ACNetz.NetzSpannung.Value);
            Assert.Equal(5.5, m.InverterData.Verschaltungsgrenzen.Schieflast.Value);
            Assert.False(m.InverterData.Verschaltungsgrenzen.IstSchieflast);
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
            // can't be had here (see SavedProjectOpensAgainWithTheSameValues).
            string file = ProjectFileOfVersion(ProgramInfo.FileVersion);

            using (new FileStream(file, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
                Assert.False(WithMessageBoxesClosed(() => LoadFile.TestIfCanLoad(file)));
            Assert.True(LoadFile.TestIfCanLoad(file));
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
