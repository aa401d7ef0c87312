/*
 * Runs the location API of the climate library against a database created fresh in a unique temp
 * folder for each test. The helper WriteWbv writes small climate files whose headers decide what
 * InitializeDatabase and ImportWbv store. The tests read results back through the API's country
 * and location lookups, or through the query classes on a PetaPoco database opened on the same
 * MeteoSyn.sdf. Dispose removes the folder together with the database.
 */
using System;
using System.Data.SqlServerCe;
using System.IO;
using System.Linq;
using QuareTix.Common;
using QuareTix.MeteoSynApi;
using QuareTix.MeteoSynApi.Infrastructure;
using Xunit;

namespace QuareTix.MeteoSyn.Tests
{
    /// <summary>The location database of the main program's climate library, on a fresh database in a temp folder.</summary>
    public class MeteoSynApiTests : IDisposable
    {
        private readonly string dir = Path.Combine(Path.GetTempPath(), "meteosyn-" + Guid.NewGuid().ToString("N"));

        public MeteoSynApiTests()
        {
            // Must run before any API or query use; several tests open MeteoSyn.sdf in this folder
            // directly.
            MeteoSynDatabaseFile.EnsureCreated(dir);
        }

        public void Dispose()
        {
            Directory.Delete(dir, true);
        }

        private static string WriteWbv(string folder, string name, int from, int to, string dSource = "DWD")
        {
            Directory.CreateDirectory(folder);
            // Longitude is written negative, but the listing test expects the location read
            // through the API to carry 13.4, with the sign turned.
            var header = new WbvHeader { Name = name, Country = "DEU", Lat = 52.5, Lon = -13.4, TZone = -1, Alt = 34, Gm = 1000000, Tm = 9.5,
                ZeitraumVon = new DateTime(from, 1, 1), ZeitraumBis = new DateTime(to, 12, 31), DSource = dSource };
            var file = Path.Combine(folder, name + ".wbv");
            // Default content, so only the header varies between the files.
            new WBVFileWriter().Write(file, header, new WbvContent());
            return file;
        }

        [Fact]
        public void InitializeDatabaseListsTheClimateFilesOfTheFolderByCountry()
        {
            WriteWbv(Path.Combine(dir, "climate"), "Berlin", 2001, 2010);
            WriteWbv(Path.Combine(dir, "climate", "sub"), "Aachen", 2001, 2010);
            // An unreadable .wbv beside the climate folders must neither stop the scan nor show up
            // as a location.
            File.WriteAllText(Path.Combine(dir, "broken.wbv"), "not a climate file");
            var api = new MeteoSynApi.MeteoSynApi(dir);

            api.InitializeDatabase();

            // Names are sorted, and the file in the subfolder is found too.
            Assert.Equal(new[] { "Aachen", "Berlin" }, api.GetLocationNamesForCountry("DEU").Select(l => l.Name).ToArray());
            Assert.Empty(api.GetLocationNamesForCountry("FRA"));
            // The first entry is Aachen; GetLocation turns it into the full record, including the
            // file path.
            var location = api.GetLocation(api.GetLocationNamesForCountry("DEU").First());
            Assert.Equal("Aachen", location.Name);
            Assert.Equal(13.4, location.Lon, 6);
            Assert.True(File.Exists(location.FileName));
        }

        [Fact]
        public void InitializeDatabaseListsAClimateFileWithoutDataSource()
        {
            // A null data source must not keep the file out of the list.
            WriteWbv(Path.Combine(dir, "climate"), "Rostock", 2001, 2010, null);
            var api = new MeteoSynApi.MeteoSynApi(dir);

            api.InitializeDatabase();

            Assert.Equal(new[] { "Rostock" }, api.GetLocationNamesForCountry("DEU").Select(l => l.Name).ToArray());
        }

        [Fact]
        public void CountriesAreSortedByTheChosenLanguage()
        {
            var api = new MeteoSynApi.MeteoSynApi(dir);

            var german = api.GetAllCountries(Sortlanguage.deu).Select(c => c.wmo3).ToArray();
            var english = api.GetAllCountries(Sortlanguage.eng).Select(c => c.wmo3).ToArray();

            // The first country depends on the sort language: DEU when sorted in German, AUT in
            // English.
            Assert.Equal("DEU", german[0]);
            Assert.Equal("AUT", english[0]);
        }

        [Fact]
        public void BoundingsQueryReturnsTheStoredRadiationPeriods()
        {
            var connectionString = "Data Source=" + Path.Combine(dir, "MeteoSyn.sdf");
            using (var connection = new SqlCeConnection(connectionString))
            {
                connection.Open();
                // Single below requires this to be the only row in the fresh table.
                new SqlCeCommand("INSERT INTO tblGstart VALUES (1991, 2010)", connection).ExecuteNonQuery();
            }

            var bounding = new BoundingsQuery(new PetaPoco.Database(connectionString, new SqlCeProviderFactory())).Execute().Single();

            Assert.Equal(1991, bounding.Gmin);
            Assert.Equal(2010, bounding.Gmax);
        }

        [Fact]
        public void CountriesWithWeatherFilesQueryReturnsTheNameAndCodeItSelects()
        {
            WriteWbv(Path.Combine(dir, "climate"), "Berlin", 2001, 2010);
            new MeteoSynApi.MeteoSynApi(dir).InitializeDatabase();
            var db = new PetaPoco.Database("Data Source=" + Path.Combine(dir, "MeteoSyn.sdf"), new SqlCeProviderFactory());

            // Name carries the location name and Description the country code, as the query
            // selects them.
            var country = new CountriesWithWeatherFilesQuery(db) { Lang = "English" }.Execute().Single();

            Assert.Equal("Berlin", country.Name);
            Assert.Equal("DEU", country.Description);
        }

        [Fact]
        public void ImportWbvCopiesTheFileOnceAndReusesTheLocation()
        {
            var source = WriteWbv(Path.Combine(dir, "incoming"), "Potsdam", 1991, 2010);
            var api = new MeteoSynApi.MeteoSynApi(dir);

            var first = api.ImportWbv(source);
            // Importing the same file again must neither copy it twice nor add a second location;
            // it returns the first id.
            var second = api.ImportWbv(source);

            Assert.NotEqual(Guid.Empty, first);
            Assert.Equal(first, second);
            // The copy lands under Weather, in a folder named after the header's country, with the
            // location name as the file name.
            Assert.True(File.Exists(Path.Combine(dir, "Weather", "DEU", "Potsdam.wbv")));
            Assert.Single(api.GetLocationNamesForCountry("DEU"));
            Assert.Throws<FileNotFoundException>(() => api.ImportWbv(Path.Combine(dir, "missing.wbv")));
        }

        [Fact]
        public void ImportWbvAddsTheFileToAStoredStationWithoutOne()
        {
            var db = new PetaPoco.Database("Data Source=" + Path.Combine(dir, "MeteoSyn.sdf"), new SqlCeProviderFactory());
            // A stored station whose name, country and period equal the file's header, but with no
            // file attached.
            var id = new LocationInsertQuery(db) { Location = new Location { WmoId = "10379", Name = "Potsdam", Country = "DEU", GStart = 1991, GEnd = 2010 } }.Execute();
            var source = WriteWbv(Path.Combine(dir, "incoming"), "Potsdam", 1991, 2010);

            // The import attaches the file to that row and returns its id instead of creating a
            // new location.
            Assert.Equal(id, new MeteoSynApi.MeteoSynApi(dir).ImportWbv(source));

            var stored = new LocationGetQuery(db) { ID = id }.Execute();
            Assert.Equal(Path.Combine(dir, "Weather", "DEU", "Potsdam.wbv"), stored.FileName);
            Assert.True(File.Exists(stored.FileName));
            // The WmoId of the stored row survives the import.
            Assert.Equal("10379", stored.WmoId);
        }
    }
}
