/*
 * Runs DatabaseAdmin's commands the way Main does, against database files the tests build from the
 * library's init.sql resource. Each command is parsed with ParseParameters and then executed with
 * Run, with the output captured in a StringWriter. Products are seeded and looked up through the
 * NHibernate repositories, and raw SQL checks go through direct SqlCe connections. Every test
 * works in its own temporary directory, which Dispose removes afterwards. Update tests build zip
 * packages on the fly, each holding a schedule.txt and the SQL scripts it names.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Runtime.InteropServices;
using System.Data.SqlServerCe;
using QuareTix.Database;
using QuareTix.Database.Helper;
using QuareTix.Database.Model.Collector;
using QuareTix.Database.Model.Common;
using QuareTix.Database.Model.Heatpump;
using QuareTix.Database.Repositories;
using Xunit;

namespace DatabaseAdmin.Tests
{
    /// <summary>
    /// Each command of DatabaseAdmin, parsed and run as Main does, on database files the tests
    /// create from the library's schema script.
    /// </summary>
    public class DatabaseAdminTests : IDisposable
    {
        private const string Password = "secret";
        /// <summary>
        /// xUnit creates a new class instance for every test, so each test gets a fresh directory
        /// with a unique name. Files from one test can't clash with another's.
        /// </summary>
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "DatabaseAdminTests_" + Guid.NewGuid().ToString("N"));

        public DatabaseAdminTests()
        {
            Directory.CreateDirectory(_dir);
        }

        public void Dispose()
        {
            // Only an IOException is swallowed here, for example when a database file is still
            // held open. A cleanup problem then never fails the test itself.
            try { Directory.Delete(_dir, true); } catch (IOException) { }
        }

        /// <summary>
        /// Creates an empty file and then runs the whole schema script against it as a single
        /// command over a password-protected connection. The script is read from the embedded
        /// "Sql.init.sql" resource. The returned path is the one every other helper takes.
        /// </summary>
        private string NewDatabase(string name)
        {
            string file = Path.Combine(_dir, name);
            File.WriteAllBytes(file, new byte[0]);
            string script;
            using (var reader = new StreamReader(ResourceResolver.GetResourceStream("Sql.init.sql")))
                script = reader.ReadToEnd();
            using (var connection = new SqlCeConnection(MiscDatabaseFunctions.BuildSqlCeConnectionString(file, Password)))
            {
                connection.Open();
                using (var command = new SqlCeCommand(script, connection))
                    command.ExecuteNonQuery();
            }
            return file;
        }

        /// <summary>
        /// Reuses an existing company with the given name if there is one. Otherwise it creates the
        /// company and copies its Userdefined flag from the product. The product's ID is always
        /// replaced with a new GUID, and UpdatedAt is set to a fixed value, so callers should use
        /// the returned ID rather than one they set themselves.
        /// </summary>
        private static Guid AddProduct(string database, Product product, string companyName)
        {
            var repository = new ProductRepository<Product> { SessionFactory = new NHibernateSessionFactory(database, Password) };
            var company = repository.GetCompanyByName(companyName);
            if (company == null)
            {
                company = new Company { ID = Guid.NewGuid(), Name = companyName, UpdatedAt = new DateTime(2017, 1, 1), Userdefined = product.Userdefined };
                repository.SaveOrUpdateCompany(company);
            }
            product.ID = Guid.NewGuid();
            product.Company = company;
            product.UpdatedAt = new DateTime(2017, 3, 1);
            repository.SaveOrUpdateProduct(product);
            return product.ID;
        }

        /// <summary>
        /// Opens a fresh session factory for each lookup, so it reads what is actually stored
        /// rather than objects cached from an earlier repository.
        /// </summary>
        private static Product FindProduct(string database, string name)
        {
            var repository = new ProductRepository<Product> { SessionFactory = new NHibernateSessionFactory(database, Password) };
            return repository.GetFirstProductByName(name);
        }

        /// <summary>
        /// If parsing returns null, the assertion fails and its message is the parser's error text.
        /// A false result from Run also fails the test. On success the command's standard output
        /// comes back as a string for the test to check.
        /// </summary>
        private static string Execute(params string[] args)
        {
            var errors = new StringWriter();
            Options options = QuareTix.Database.DatabaseAdmin.ParseParameters(args, errors);
            Assert.True(options != null, errors.ToString());
            var output = new StringWriter();
            Assert.True(QuareTix.Database.DatabaseAdmin.Run(options, output));
            return output.ToString();
        }

        /// <summary>
        /// Runs one SQL statement on a separate connection and returns the first column of the
        /// first row.
        /// </summary>
        private static object Scalar(string database, string sql)
        {
            using (var connection = new SqlCeConnection(MiscDatabaseFunctions.BuildSqlCeConnectionString(database, Password)))
            {
                connection.Open();
                using (var command = new SqlCeCommand(sql, connection))
                    return command.ExecuteScalar();
            }
        }

        [Fact]
        public void ShowDatabaseVersion_PrintsSchemaVersion()
        {
            // A freshly created database is expected to report schema version 14 and echo the path
            // it opened.
            string db = NewDatabase("show.sdf");
            string output = Execute("-d", db, "-p", Password, "-s");
            Assert.Contains("Schema version: 14", output);
            Assert.Contains("Database: " + db, output);
        }

        [Fact]
        public void Export_WritesOnlyUserdefinedProducts_IncludingFresnelCollector()
        {
            string db = NewDatabase("export.sdf");
            // One user-defined Fresnel collector and one library collector go in; only the first
            // should come out in the export.
            AddProduct(db, new Fresnelkollektor { Name = "My Fresnel", Userdefined = true, AnzahlRoehren = 12 }, "My Company");
            AddProduct(db, new Flachkollektor { Name = "Library Collector", Userdefined = false }, "Standard");
            string zip = Path.Combine(_dir, "export.zip");

            // "-e" writes a zip file, and its "Components.xml" entry is read back below.
            Execute("-d", db, "-p", Password, "-e", zip);

            using (var archive = ZipFile.OpenRead(zip))
            using (var reader = new StreamReader(archive.GetEntry("Components.xml").Open()))
            {
                string xml = reader.ReadToEnd();
                Assert.Contains("<Fresnelkollektor>", xml);
                Assert.Contains("My Fresnel", xml);
                Assert.DoesNotContain("Library Collector", xml);
            }
        }

        [Fact]
        public void Import_InsertsExportedProductsWithTheirCompany()
        {
            string source = NewDatabase("source.sdf");
            // The product carries a type-specific value, 0.5, so the test can check that subclass
            // fields survive the round trip and not only the base Product fields.
            Guid id = AddProduct(source, new Parabolrinnenkollektor { Name = "My Trough", Userdefined = true, Iaml3 = 0.5 }, "Trough Maker");
            string zip = Path.Combine(_dir, "components.zip");
            Execute("-d", source, "-p", Password, "-e", zip);
            string target = NewDatabase("target.sdf");

            Execute("-d", target, "-p", Password, "-i", zip);

            var imported = (Parabolrinnenkollektor)FindProduct(target, "My Trough");
            // The import keeps the exported ID and does not assign a new one.
            Assert.Equal(id, imported.ID);
            Assert.Equal(0.5, imported.Iaml3);
            Assert.Equal("Trough Maker", imported.Company.Name);
        }

        [Fact]
        public void Import_OfMissingFile_FailsWithFileNotExist()
        {
            string db = NewDatabase("import.sdf");
            // Importing a zip that doesn't exist is expected to throw a COMException with
            // ErrorCode 517, not to return false.
            var ex = Assert.Throws<COMException>(() => Execute("-d", db, "-p", Password, "-i", Path.Combine(_dir, "none.zip")));
            Assert.Equal(517, ex.ErrorCode);
        }

        [Fact]
        public void Replace_CopiesNewDatabaseAndKeepsUserdefinedProducts()
        {
            string db = NewDatabase("user.sdf");
            AddProduct(db, new Flachkollektor { Name = "Own Collector", Userdefined = true }, "Own Company");
            string replacement = NewDatabase("new.sdf");
            // Only the replacement file holds "New Library Collector", and only the original holds
            // "Own Collector".
            AddProduct(replacement, new Flachkollektor { Name = "New Library Collector", Userdefined = false }, "Standard");

            Execute("-d", db, "-p", Password, "-r", replacement);

            Assert.NotNull(FindProduct(db, "New Library Collector"));
            Assert.NotNull(FindProduct(db, "Own Collector"));
            // The user's product must end up in the replaced database. The replacement source file
            // itself must stay without it.
            Assert.Null(FindProduct(replacement, "Own Collector"));
        }

        /// <summary>
        /// Each tuple becomes one zip entry: Item1 is the entry name and Item2 its text content.
        /// </summary>
        private string UpdatePackage(string name, params Tuple<string, string>[] entries)
        {
            string file = Path.Combine(_dir, name);
            using (var archive = ZipFile.Open(file, ZipArchiveMode.Create))
            {
                foreach (var entry in entries)
                    using (var writer = new StreamWriter(archive.CreateEntry(entry.Item1).Open()))
                        writer.Write(entry.Item2);
            }
            return file;
        }

        [Fact]
        public void Update_RunsScheduledScriptsAndKeepsUserdefinedProducts()
        {
            string db = NewDatabase("update.sdf");
            AddProduct(db, new Flachkollektor { Name = "Own Collector", Userdefined = true }, "Own Company");
            // The script deletes every collector and product row, including the user's own. The
            // Own Collector assertion below therefore shows that the update keeps user-defined
            // products even so. Statements in the script are separated by GO lines.
            string package = UpdatePackage("update.zip",
                Tuple.Create("schedule.txt", "# products\r\nproducts.sql\r\n"),
                Tuple.Create("products.sql", "delete from Collector_Flachkollektoren\r\nGO\r\ndelete from Collector_Kollektoren\r\nGO\r\ndelete from Common_Products\r\nGO\r\nupdate DatabaseUpdates set Description = 'Update 1'\r\nGO\r\n"));

            Execute("-d", db, "-p", Password, "-u", package);

            Assert.Equal("Update 1", Scalar(db, "select Description from DatabaseUpdates"));
            Assert.NotNull(FindProduct(db, "Own Collector"));
            // Also checks that no "products.sql" is left behind in the system temp directory after
            // the update.
            Assert.False(File.Exists(Path.Combine(Path.GetTempPath(), "products.sql")));
        }

        [Fact]
        public void Update_FindsAGuidNamedInUpperCase_InADatabaseLaidOutBySqlite3()
        {
            // As the README lays out a database: sqlite3 file < init.sql (SQL Compact compares GUIDs without case).
            string db = Path.Combine(_dir, "sqlite3.sdf");
            using (var process = Process.Start(new ProcessStartInfo("sqlite3", "\"" + db + "\"") { UseShellExecute = false, RedirectStandardInput = true }))
            using (var reader = new StreamReader(ResourceResolver.GetResourceStream("Sql.init.sql")))
            {
                process.StandardInput.Write(reader.ReadToEnd());
                process.StandardInput.Close();
                process.WaitForExit();
            }
            // The database is created by sqlite3 from init.sql, and the product is then stored
            // through NHibernate like anywhere else.
            Guid id = AddProduct(db, new Flachkollektor { Name = "Library Collector", Userdefined = false }, "Standard");
            string package = UpdatePackage("guid.zip",
                Tuple.Create("schedule.txt", "products.sql\r\n"),
                Tuple.Create("products.sql", "update Common_Products set Name = 'Renamed Collector' where ID = '" + id.ToString().ToUpperInvariant() + "'\r\nGO\r\n"));

            Execute("-d", db, "-p", Password, "-u", package);

            Assert.Equal(id, FindProduct(db, "Renamed Collector")?.ID);
        }

        [Fact]
        public void Update_WithoutSchedule_FailsWith514()
        {
            string db = NewDatabase("update.sdf");
            string package = UpdatePackage("noschedule.zip", Tuple.Create("products.sql", "update DatabaseUpdates set Description = 'x'\r\nGO\r\n"));
            // Deletes any schedule.txt in the temp directory first, so that the expected failure
            // can only come from the package lacking a schedule.
            File.Delete(Path.Combine(Path.GetTempPath(), "schedule.txt"));

            var ex = Assert.Throws<COMException>(() => Execute("-d", db, "-p", Password, "-u", package));
            // A package without schedule.txt must throw a COMException with ErrorCode 514.
            Assert.Equal(514, ex.ErrorCode);
        }

        [Fact]
        public void Update_WithoutSchedule_FailsWith514_AfterAnUpdateThatFailed()
        {
            string db = NewDatabase("update.sdf");
            string failing = UpdatePackage("failing.zip", Tuple.Create("schedule.txt", "bad.sql\r\n"), Tuple.Create("bad.sql", "update NoSuchTable set x = 1\r\nGO\r\n"));
            // The first update fails on a table that doesn't exist. The second package, which has
            // no schedule, must then still fail with 514 and not pick up anything the failed run
            // left behind.
            Assert.Throws<COMException>(() => Execute("-d", db, "-p", Password, "-u", failing));
            string package = UpdatePackage("noschedule.zip", Tuple.Create("products.sql", "update DatabaseUpdates set Description = 'x'\r\nGO\r\n"));

            var ex = Assert.Throws<COMException>(() => Execute("-d", db, "-p", Password, "-u", package));
            Assert.Equal(514, ex.ErrorCode);
        }

        [Fact]
        public void Update_KeepsUserdefinedProducts_OfTwoCompaniesWithTheSameName()
        {
            string db = NewDatabase("twins.sdf");
            AddProduct(db, new Flachkollektor { Name = "Twin Collector", Userdefined = true }, "Twin");
            var repository = new ProductRepository<Product> { SessionFactory = new NHibernateSessionFactory(db, Password) };
            // A second company with the same name "Twin" is stored directly and has no products.
            // Name lookups are therefore ambiguous during the update.
            repository.SaveOrUpdateCompany(new Company { ID = Guid.NewGuid(), Name = "Twin", UpdatedAt = new DateTime(2017, 1, 1), Userdefined = true });
            string package = UpdatePackage("twins.zip", Tuple.Create("schedule.txt", "version.sql\r\n"), Tuple.Create("version.sql", "update DatabaseUpdates set Description = 'Update 2'\r\nGO\r\n"));

            Execute("-d", db, "-p", Password, "-u", package);

            // Both the company name and the product attached to the first "Twin" company must
            // survive the update.
            Assert.True(repository.CompanyExists("Twin"));
            Assert.NotNull(FindProduct(db, "Twin Collector"));
        }

        [Fact]
        public void DeletingTestPointAndLimit_OfAnEditedHeatPump_RemovesThem()
        {
            string db = NewDatabase("heatpump.sdf");
            var pump = new SoleWasserWaermepumpe { Name = "Own Pump", Userdefined = true };
            // Each child entry points back to its pump through Waermepumpe. The pump is then saved
            // together with its test point and its limit.
            pump.Pruefpunkte.Add(new Pruefpunkt { ID = Guid.NewGuid(), Waermepumpe = pump, Heizleistung = 8000 });
            pump.Einsatzgrenzen.Add(new Einsatzgrenze { ID = Guid.NewGuid(), Waermepumpe = pump, TGrenzQuelle = -20 });
            Guid id = AddProduct(db, pump, "Pump Maker");
            var repository = new HeatpumpRepository { SessionFactory = new NHibernateSessionFactory(db, Password) };
            // The pump is loaded twice and edited each time, so each delete runs on an instance
            // that also has an unsaved change to Gewicht.
            var first = (Waermepumpe)repository.GetProductByID(id);
            first.Gewicht = 120;
            repository.DeletePruefpunkt(first, first.Pruefpunkte.First());
            var second = (Waermepumpe)repository.GetProductByID(id);
            second.Gewicht = 130;
            repository.DeleteEinsatzgrenze(second, second.Einsatzgrenzen.First());

            Assert.Empty(first.Pruefpunkte);
            Assert.Empty(second.Einsatzgrenzen);
            // Besides the in-memory collections, the table count confirms that the test point row
            // was actually removed from the database.
            Assert.Equal(0, Convert.ToInt32(Scalar(db, "select count(*) from Heatpump_Pruefpunkte")));
        }

        [Fact]
        public void SystemTemplates_AfterTheHotWaterList_AreAllListedAndFoundByID()
        {
            string db = NewDatabase("templates.sdf");
            // Only the first template is flagged for hot water, and the second one is flagged for
            // heating.
            AddProduct(db, new SystemTemplate { Name = "Hot Water", Trinkwarmwasser = true }, "Template Maker");
            Guid heating = AddProduct(db, new SystemTemplate { Name = "Heating", Heizung = true }, "Template Maker");
            var repository = new SystemTemplateRepository { SessionFactory = new NHibernateSessionFactory(db, Password) };

            // The hot-water query must return exactly one template, while the full list must still
            // contain both. The heating template must also be found by its ID after the hot-water
            // list has been read.
            Assert.Single(repository.GetDomesticHotWaterTemplates());
            Assert.Equal(2, repository.GetSystemTemplates().Count);
            Assert.NotNull(repository.GetSystemTemplateByID(heating));
        }

        [Fact]
        public void Favorites_AreWrittenToAFileThatDoesNotExistYet()
        {
            // The file doesn't exist yet when WriteToFile is called.
            string file = Path.Combine(_dir, "favorites.txt");
            var favorites = new Favorites();
            favorites.Add("Own Collector");

            favorites.WriteToFile(file);

            favorites.ReadFromFile(file);
            Assert.True(favorites.Contains("Own Collector"));
        }

        [Fact]
        public void Migrate_BringsVersion13DatabaseToVersion14()
        {
            string db = NewDatabase("old.sdf");
            using (var connection = new SqlCeConnection(MiscDatabaseFunctions.BuildSqlCeConnectionString(db, Password)))
            {
                connection.Open();
                // Dropping the two concentrating-collector tables and setting the version to 13
                // makes the database look like an older schema for the migration.
                foreach (string sql in new[] { "drop table Collector_Fresnelkollektoren", "drop table Collector_Parabolrinnenkollektoren", "update DatabaseUpdates set Version = 13" })
                    using (var command = new SqlCeCommand(sql, connection))
                        command.ExecuteNonQuery();
            }

            string output = Execute("-d", db, "-p", Password, "-m");

            // The migration output must report that it re-created the Fresnel table. After that, a
            // Fresnel product must be storable again.
            Assert.Contains("Migration: Added table Collector_Fresnelkollektoren", output);
            Assert.Equal(14, new DatabaseInfo(MiscDatabaseFunctions.BuildSqlCeConnectionString(db, Password)).SchemaVersion);
            AddProduct(db, new Fresnelkollektor { Name = "After Migration", Userdefined = true }, "Own Company");
            Assert.NotNull(FindProduct(db, "After Migration"));
        }

        [Fact]
        public void ResetMostRecentUpdate_SetsDateOfDatabaseAndNewestProducts()
        {
            string db = NewDatabase("reset.sdf");
            AddProduct(db, new Flachkollektor { Name = "Newest", Userdefined = false }, "Standard");
            using (var connection = new SqlCeConnection(MiscDatabaseFunctions.BuildSqlCeConnectionString(db, Password)))
            {
                connection.Open();
                // MostRecentProductUpdateAt is set to the product's UpdatedAt value, so both dates
                // start out later than the one the reset command is given.
                using (var command = new SqlCeCommand("update DatabaseUpdates set MostRecentProductUpdateAt = @date", connection))
                {
                    command.Parameters.AddWithValue("@date", new DateTime(2017, 3, 1));
                    command.ExecuteNonQuery();
                }
            }

            // The reset date is given as a yyyy-MM-dd argument.
            Execute("-d", db, "-p", Password, "--reset-most-recent-update", "2016-05-26");

            Assert.Equal(new DateTime(2016, 5, 26), new DatabaseInfo(MiscDatabaseFunctions.BuildSqlCeConnectionString(db, Password)).MostRecentProductDate);
            // The reset also changes the UpdatedAt value of the newest product, not only the
            // database-level date.
            Assert.Equal(new DateTime(2016, 5, 26), FindProduct(db, "Newest").UpdatedAt);
        }

        [Fact]
        public void Parse_WithoutDatabaseOption_FailsAndPrintsHelp()
        {
            var errors = new StringWriter();
            // Without -d, parsing returns null and writes help text that mentions the database
            // file and lists the options.
            Assert.Null(QuareTix.Database.DatabaseAdmin.ParseParameters(new[] { "-s" }, errors));
            Assert.Contains("database-file", errors.ToString());
            Assert.Contains("-u, --update-from", errors.ToString());
        }

        [Fact]
        public void Run_WithoutMainOption_ReportsInvalidParameters()
        {
            var output = new StringWriter();
            // Parsing succeeds with only -d, but Run returns false and writes a message because no
            // command was given. The database file is never opened.
            Options options = QuareTix.Database.DatabaseAdmin.ParseParameters(new[] { "-d", "x.sdf" }, new StringWriter());
            Assert.False(QuareTix.Database.DatabaseAdmin.Run(options, output));
            Assert.Contains("No main option specified", output.ToString());
        }

        [Fact]
        public void Main_WithMissingDatabaseFile_ExitsWithCode1()
        {
            // CodeBase is a file URI, so it is converted to a local path before the executable is
            // started.
            string exe = new Uri(typeof(Options).Assembly.CodeBase).LocalPath;
            // Under Mono the assembly is started through the "mono" launcher, with the
            // executable's path as its first argument. Elsewhere the executable is run directly.
            var start = new ProcessStartInfo(Type.GetType("Mono.Runtime") != null ? "mono" : exe)
            {
                Arguments = (Type.GetType("Mono.Runtime") != null ? "\"" + exe + "\" " : "") + "-d \"" + Path.Combine(_dir, "missing.sdf") + "\" -s",
                UseShellExecute = false,
                RedirectStandardOutput = true
            };
            using (var process = Process.Start(start))
            {
                string output = process.StandardOutput.ReadToEnd();
                process.WaitForExit();
                // A missing database file must end the process with exit code 1 and print the
                // message on standard output.
                Assert.Equal(1, process.ExitCode);
                Assert.True(output.Contains("Database file is missing!"), output);
            }
        }
    }
}
