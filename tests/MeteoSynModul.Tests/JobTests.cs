/*
 * Exercises the location picker through the program's own composition, using the shared
 * ProgramFixture of the "program" collection, which points the climate folder and geo services at
 * temporary resources. Most tests write climate files with the fixture's WriteWbv or the
 * ClimateFiles generators, run an importer or WbvLocationModel, and then read back what
 * CitiesForCountryQuery returns for a three-letter country code. UI tests put the presenter's view
 * into a shown Form and reach private members by reflection. All tests share one database and
 * climate folder, so each test uses its own location names and asserts only on what no other test
 * writes.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using QuareTix.Common;
using QuareTix.MeteoSynModul;
using Xunit;

namespace MeteoSynModul.Tests
{
    /// <summary>The jobs of the location picker through its own composition (presenters, importers, converters).</summary>
    [Collection("program")]
    public class JobTests
    {
        /// <summary>
        /// One fixture instance serves the whole collection, so anything a test writes into its
        /// database or folders stays visible to the other tests.
        /// </summary>
        private readonly ProgramFixture _f;

        /// <summary>
        /// xUnit passes in the collection fixture, which is built once before the first test of the
        /// collection.
        /// </summary>
        public JobTests(ProgramFixture fixture)
        {
            _f = fixture;
        }

        /// <summary>
        /// Resolves the query from the composition, sets its Country to the ISO3 code and returns
        /// the locations Execute finds in the database at that moment.
        /// </summary>
        private System.Collections.Generic.List<Location> Locations(string iso3)
        {
            var query = _f.Resolve<CitiesForCountryQuery>();
            query.Country = iso3;
            return query.Execute();
        }

        private string[] LocationNames(string iso3) => Locations(iso3).Select(l => l.Name).ToArray();

        /// <summary>
        /// Resolves the concrete importer type but returns it as IImportManager, so the tests use
        /// only Convert and Message.
        /// </summary>
        private IImportManager Importer<T>() where T : IImportManager => _f.Resolve<T>();

        /// <summary>
        /// Runs MeteoSyn.exe from the folder of the assembly that holds FeatureToggle, under mono,
        /// with the single argument "smoketest". The process must end within 60 seconds with exit
        /// code 1.
        /// </summary>
        [Fact]
        public void SmoketestArgumentEndsTheProgramWithCode1BeforeAnyWindow()
        {
            var exe = Path.Combine(Path.GetDirectoryName(typeof(FeatureToggle).Assembly.Location), "MeteoSyn.exe");
            var start = new ProcessStartInfo("mono", "\"" + exe + "\" smoketest") { UseShellExecute = false };
            using (var process = Process.Start(start))
            {
                Assert.True(process.WaitForExit(60000));
                Assert.Equal(1, process.ExitCode);
            }
        }

        /// <summary>
        /// The test host's command line contains "testhost", yet that toggle stays off. "solargis"
        /// is on only because the fixture switched it on with SetOn.
        /// </summary>
        [Fact]
        public void FeatureTogglesComeFromTheArgumentsNotFromTheProgramPath()
        {
            Assert.Contains("testhost", Environment.CommandLine);

            Assert.False(FeatureToggle.IsOn("testhost"));
            Assert.True(FeatureToggle.IsOn("solargis"));
        }

        [Fact]
        public void RecreateDatabaseListsTheClimateFilesOfTheFolderAndSkipsBrokenOnes()
        {
            // ReCreateDatabase scans all of MeteoDir, including files other tests left there. For
            // DEU the test therefore only checks that Rostock is among the names, while AUT must
            // hold exactly Graz because no other test writes an AUT file.
            var folder = Path.Combine(_f.MeteoDir, "recreate");
            _f.WriteWbv(folder, "Rostock", "DEU", 54.09, 12.1, 1991, 2010);
            _f.WriteWbv(Path.Combine(folder, "AUT"), "Graz", "AUT", 47.07, 15.44, 1991, 2010);
            // This .wbv holds plain text and no header; the rebuild has to skip it and still list
            // both valid files, one of them in a subfolder.
            File.WriteAllText(Path.Combine(folder, "broken.wbv"), "no climate file");
            var model = _f.Resolve<WbvLocationModel>();

            model.ReCreateDatabase(_f.MeteoDir, new Progress<RefreshDbProgress>());

            Assert.Contains("Rostock", LocationNames("DEU"));
            Assert.Equal(new[] { "Graz" }, LocationNames("AUT"));
            Assert.True(model.IsOldInstallation());
        }

        [Fact]
        public void ListTabShowsTheLocationsOfTheChosenCountry()
        {
            _f.WriteWbv(Path.Combine(_f.MeteoDir, "list"), "Aachen", "DEU", 50.78, 6.08, 1991, 2010);
            _f.WriteWbv(Path.Combine(_f.MeteoDir, "list"), "Basel", "CHE", 47.56, 7.59, 1991, 2010);
            _f.Resolve<WbvLocationModel>().ReCreateDatabase(_f.MeteoDir, new Progress<RefreshDbProgress>());
            var presenter = _f.Resolve<ListPresenter>();
            // The presenter keeps its view in the private field _view; reflection returns that
            // exact instance, so the test sees what the presenter updates.
            var view = (QuareTix.MeteoSynModul.ListView)typeof(ListPresenter).GetField("_view", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(presenter);
            using (var form = new Form())
            {
                form.Controls.Add(view);
                // Shown, as in the program (the presenter hands its updates over by BeginInvoke).
                form.Show();
                var switzerland = _f.Resolve<ICountryModel>().AllCountries.Single(c => c.wmo3 == "CHE");

                presenter.CountrySelected(switzerland);
                // DoEvents runs the callbacks queued by BeginInvoke, so the grid holds its new
                // data source before it is read.
                Application.DoEvents();

                // LocationsGrid is a private field of the view; its DataSource is read by
                // reflection and cast to List<Location>, so any other data-source type would fail
                // the cast.
                var grid = typeof(QuareTix.MeteoSynModul.ListView).GetField("LocationsGrid", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(view);
                var shown = (System.Collections.Generic.List<Location>)grid.GetType().GetProperty("DataSource").GetValue(grid);
                // Basel, written above, is the only CHE location, so an exact match proves the
                // list is filtered by the chosen country.
                Assert.Equal(new[] { "Basel" }, shown.Select(l => l.Name).ToArray());
            }
        }

        [Fact]
        public void ListKeysOnTheEmptyListOfACountryWithoutLocationsDoNothing()
        {
            var presenter = _f.Resolve<ListPresenter>();
            var view = (QuareTix.MeteoSynModul.ListView)typeof(ListPresenter).GetField("_view", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(presenter);
            using (var form = new Form())
            {
                form.Controls.Add(view);
                form.Show();
                // No test writes a French location, so after DoEvents the grid is empty and has no
                // current row.
                presenter.CountrySelected(_f.Resolve<ICountryModel>().AllCountries.Single(c => c.wmo3 == "FRA"));
                Application.DoEvents();
                // The private KeyPress handler is invoked directly. The test has no assertion and
                // passes as long as no call throws, because a handler exception reaches the test
                // wrapped in a TargetInvocationException. '(' and '&' have the codes 40 and 38,
                // the same values as Keys.Down and Keys.Up.
                var keyPress = typeof(QuareTix.MeteoSynModul.ListView).GetMethod("LocationsGrid_KeyPress", BindingFlags.NonPublic | BindingFlags.Instance);

                // Enter, next row and previous row with no active row.
                foreach (var key in "\r(&")
                    keyPress.Invoke(view, new object[] { view, new KeyPressEventArgs(key) });
            }
        }

        [Fact]
        public void CountryListsOfADatabaseWithoutTablesAreEmptyAndTheErrorIsReported()
        {
            // Creates a new, empty SQL Server Compact file under the fixture root, so the queries
            // below find none of the tables they read.
            var connectionString = "Data Source=" + Path.Combine(_f.Root, "tableless.sdf");
            new System.Data.SqlServerCe.SqlCeEngine(connectionString).CreateDatabase();
            var db = new PetaPoco.Database(connectionString, new System.Data.SqlServerCe.SqlCeProviderFactory());
            string error = null;
            // The handler is registered before the model is built because the assertion right
            // after the CountryModel constructor already expects the error to have been reported.
            Action<ErrorOccured> report = e => error = e.Message;
            DomainEvents.Register(report);
            try
            {
                var model = new CountryModel(new BoundingsQuery(db), new AllCountriesQuery(db), new CountriesWithWeatherFilesQuery(db));

                // The reported message must contain "Bounding", and the model still comes up with
                // an empty country list and "--" for the DEU lookup.
                Assert.Contains("Bounding", error);
                Assert.Empty(model.CountriesWithWeatherFiles);
                Assert.Equal("--", model.Iso3ToIso2("DEU"));
            }
            finally
            {
                // Unregistering in finally keeps errors raised by later tests out of this handler
                // and its captured variable.
                DomainEvents.Unregister(report);
            }
        }

        [Fact]
        public void WbvImportCopiesTheFileIntoTheUserFolderOfItsCountry()
        {
            // The Potsdam file is written outside MeteoDir, so the import has to copy it in.
            var file = _f.WriteWbv(Path.Combine(_f.Root, "incoming"), "Potsdam", "DEU", 52.38, 13.06, 1991, 2010);
            var importer = Importer<WbvImportManager>();

            // If Convert fails, the importer's Message becomes the assertion message.
            Assert.True(importer.Convert(file), importer.Message);

            // The copy lands in MeteoDir/_userfiles/<country>/<name>.wbv, with DEU taken from the
            // file's header.
            Assert.True(File.Exists(Path.Combine(_f.MeteoDir, "_userfiles", "DEU", "Potsdam.wbv")));
            Assert.Contains("Potsdam", LocationNames("DEU"));
            // Converting the same file a second time returns false once a file of that name sits
            // in the user folder.
            Assert.False(importer.Convert(file));
        }

        [Fact]
        public void DroppedWbvDoesNotReplaceAFileOfTheSameNameInTheUserFolder()
        {
            var model = _f.Resolve<WbvLocationModel>();
            var userDir = Path.Combine(_f.MeteoDir, "_userfiles");
            // The first Cottbus file, covering 1991 to 2010, is imported into the user folder.
            Assert.True(model.ImportWbv(_f.WriteWbv(Path.Combine(_f.Root, "drop1"), "Cottbus", "DEU", 51.76, 14.33, 1991, 2010), userDir));
            var second = _f.WriteWbv(Path.Combine(_f.Root, "drop2"), "Cottbus", "DEU", 51.76, 14.33, 1981, 1990);

            // A second Cottbus file covering 1981 to 1990 is refused.
            Assert.False(model.ImportWbv(second, userDir));

            // The stored file still starts in 1991, so it was not overwritten, and the database
            // holds a single Cottbus.
            Assert.Equal(1991, WbvHeaderReader.GetHeader(Path.Combine(userDir, "DEU", "Cottbus.wbv")).ZeitraumVon.Year);
            Assert.Single(Locations("DEU"), l => l.Name == "Cottbus");
        }

        [Fact]
        public void MeteonormDatImportCompletesTheLocationFromTheGeoServicesAndWritesAWbv()
        {
            // The generated header line is "52.31,-13.24,40,-1": degrees.minutes, with longitude
            // and zone west-positive. The file names no country.
            var file = ClimateFiles.Meteonorm(Path.Combine(_f.Root, "mn"), "Berlin Dahlem");

            Assert.True(Importer<MeteonormImportManager>().Convert(file));

            // The location is found under DEU although the file carries no country, so the country
            // is completed during the import.
            var location = Locations("DEU").Single(l => l.Name == "Berlin Dahlem");
            // Zone -1 (west-positive) becomes TZone 1. Latitude 52.31 reads as 52 degrees 31
            // minutes, 52 + 31/60 = 52.5167, checked to six places.
            Assert.Equal(1, location.TZone);
            Assert.Equal(52 + 31 / 60.0, location.Lat, 6);
            var header = WbvHeaderReader.GetHeader(location.FileName);
            Assert.Equal("Meteonorm", header.DSource);
            // The generated temperature swings around 9, so the annual mean Tm in the .wbv header
            // must fall between 8 and 10.
            Assert.InRange(header.Tm, 8, 10);
        }

        [Fact]
        public void MalformedMeteonormFileIsRejectedAndNothingIsImported()
        {
            // The file has only 100 hourly rows instead of 8760; Convert must return false and no
            // location may appear.
            var file = ClimateFiles.Meteonorm(Path.Combine(_f.Root, "bad"), "Kurzdatei", hours: 100);
            var importer = Importer<MeteonormImportManager>();

            Assert.False(importer.Convert(file));

            Assert.DoesNotContain("Kurzdatei", LocationNames("DEU"));
        }

        [Fact]
        public void SolarGisHourlyCsvImportWritesTheLocationWithItsValues()
        {
            // The generated hours start in 2015 and carry a constant wind speed of 2.5.
            var file = ClimateFiles.SolarGis(Path.Combine(_f.Root, "sg"), "Adlershof");

            Assert.True(Importer<SolarGisHourlyImportManager>().Convert(file));

            var location = Locations("DEU").Single(l => l.Name == "Adlershof");
            // GStart must equal the year of the generated hours, and time step 100 must keep the
            // wind value 2.5 as F.
            Assert.Equal(2015, location.GStart);
            var wbv = WbvFileReader.GetFileContent(location.FileName);
            Assert.Equal("SolarGIS", wbv.Header.DSource);
            Assert.Equal(2.5, wbv.Content.TimeSteps[100].F);
        }

        [Fact]
        public void TryDatImportReadsStationPeriodAndPosition()
        {
            // The header gives the period as "Bezugszeitraum : 1995-2012" and the position in the
            // "Lage" line as 52 degrees 22 minutes north.
            var file = ClimateFiles.Try(Path.Combine(_f.Root, "try"), "Potsdam TRY");

            Assert.True(Importer<TryImportManager>().Convert(file));

            var location = Locations("DEU").Single(l => l.Name == "Potsdam TRY");
            Assert.Equal(1995, location.GStart);
            Assert.Equal(2012, location.GEnd);
            // 52 + 22/60 = 52.3667 degrees.
            Assert.Equal(52 + 22 / 60.0, location.Lat, 6);
        }

        [Fact]
        public void Meteonorm7HoursGiveBackTheHourlyValuesAndSummaryTheyWereSetWith()
        {
            // Each of the 4 rows holds 8763 entries. The test fills index 10 for one hour, plus
            // indices 8761 and 8762, past the 8760 hours of a year, which SetMn7Hours turns into
            // summary values.
            var data = new mnd_70.mnd_class1.f8763_4s { fd = new float[4, 8763] };
            data.fd[0, 10] = 2.5f;
            data.fd[1, 10] = 12;
            data.fd[0, 8761] = 12;
            data.fd[1, 8762] = 1;
            var hours = new Meteonorm7Hours();

            hours.SetMn7Hours(data);

            // The stored 2.5 comes back as 3, so G rounds the float it reads; T returns the 12
            // from row 1.
            Assert.Equal(3, hours.G(10));
            Assert.Equal(12, hours.T(10));
            // With 12 at [0, 8761] the error message is this text, and the 1 at [1, 8762] becomes
            // TZone 1.
            Assert.Equal("Meteodaten nicht gefunden", hours.ErrorMessage);
            Assert.Equal(1, hours.TZone);
        }

        [Fact]
        public void DatFileFromHourlyDataWritesTheTimeZoneWestPositiveAsTheOtherHeader()
        {
            // Empty hourly data are enough here, since only the header line is checked.
            var hours = new MeteonormHours();
            hours.SetMn7Hours(new mnd_70.mnd_class1.f8763_4s { fd = new float[4, 8763] });
            var location = new Location { Name = "Berlin", Lat = 52.5, Lon = 13.4, Alt = 34, TZone = 1 };

            // Element 1 of the returned lines is the header line holding position, altitude and
            // zone.
            var header = new DatFileFormat().GetDatFileFormat(location, hours)[1];

            // Altitude 34 and zone 1 appear as ",34,-1": the zone sign is flipped to
            // west-positive, as in the Meteonorm header line.
            Assert.EndsWith(",34,-1,-30", header);
            // The static overload, given the same hours wrapped in SelraTorHours, must produce an
            // identical header line.
            Assert.Equal(DatFileFormat.GetDatFileFormat(location, new SelraTorHours(hours))[1], header);
        }
    }
}
