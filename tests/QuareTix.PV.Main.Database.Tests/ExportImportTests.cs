/*
 * Exports a user product database built by hand with DBExportPresenter, replaces the user database
 * with another one holding a different module, and imports the exported file with the internal
 * DBImportPresenter. The tests then read the module names straight from the user database and
 * check the import's messages and progress lines. ConfigInfo.DbUserPath and DbFile are static and
 * shared by export, import and ModuleNames; the constructor sets them for each test. The views,
 * progress, features and constraints passed in are small classes that answer fixed values and
 * record what they are told.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.IO;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.ProgramConfiguration;
using Xunit;

namespace QuareTix.PV.Main.Database.Tests
{
    /// <summary>
    /// The user's product database exported to a folder (DBExportPresenter) and imported back
    /// (DBImportPresenter, merging by SqlCeUpdater) after the user's database was replaced.
    /// </summary>
    [Collection("product database")]
    public sealed class ExportImportTests : IDisposable
    {
        /// <summary>
        /// A new folder per test instance; its export subfolder receives the exported copy.
        /// </summary>
        private readonly string folder = Path.Combine(Path.GetTempPath(), "pvmainexp-" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The manufacturer every inserted module points to; the forbidden-manufacturer test puts
        /// this ID on the constraint list.
        /// </summary>
        private readonly Guid companyId = Guid.NewGuid();

        /// <summary>
        /// Records messages and errors in one list, with an error added as the text "error", so
        /// Export can require that exactly one message came back.
        /// </summary>
        private sealed class ExportView : IDBExportView
        {
            public readonly List<string> Messages = new List<string>();
            /// <summary>
            /// Gives the same answer, 1, for any file the presenter asks about, so the export never
            /// waits on a dialog.
            /// </summary>
            public int OverrideConfirmation(string filename) { return 1; }
            public void ShowDialog() { }
            public void ShowError() { Messages.Add("error"); }
            public void ShowMessage(string message) { Messages.Add(message); }
        }

        /// <summary>
        /// Errors and messages go into one list, so the import test can require that the success
        /// text is the only entry.
        /// </summary>
        private sealed class ImportView : IDBImportView
        {
            public readonly List<string> Messages = new List<string>();
            public string Filter { set { } }
            public string InitialDirectory { get; set; }
            public void ShowDialog() { }
            public void ShowError(string errorMsg) { Messages.Add(errorMsg); }
            public void ShowMessage(string errorMsg) { Messages.Add(errorMsg); }
        }

        /// <summary>
        /// Collects every info line the update reports; the tests look for a module name among
        /// them.
        /// </summary>
        private sealed class Progress : IDBUpdateProgress
        {
            public readonly List<string> Infos = new List<string>();
            public bool IsDialogVisible { get; set; }
            public void AddUpdateInfos(List<string> list) { Infos.AddRange(list); }
            public void UpdateTerminated() { }
            public void _ShowDialog() { }
        }

        /// <summary>
        /// Enables every kind of update, so no table is left out of the import for lack of a
        /// feature.
        /// </summary>
        private sealed class Features : IFeaturesManager
        {
            public bool WithTariffUpdate { get { return true; } }
            public bool WithBatterieUpdate { get { return true; } }
            public bool WithBatterieInvUpdate { get { return true; } }
            public bool WithGeneratorUpdate { get { return true; } }
        }

        /// <summary>
        /// One object serves as the manager and as its single item: GetItem returns itself for the
        /// PV module type and null for every other type, so the company and product lists below
        /// only apply to modules.
        /// </summary>
        private sealed class Constraints : IConstraintManager, IConstraintManagerItem
        {
            public bool IsRegistered { get; set; }
            /// <summary>
            /// For example, DBProductTypeInfo.PvModuleId gives this object with its
            /// ForbiddenCompanyList, while any other product type ID gives null.
            /// </summary>
            public IConstraintManagerItem GetItem(Guid productTypeID) { return productTypeID == DBProductTypeInfo.PvModuleId ? this : null; }
            public bool IsProductTypeAllowed(Guid productTypeId) { return true; }
            public List<Guid> AllowedCompanyList { get; } = new List<Guid>();
            public List<Guid> AllowedProductsList { get; } = new List<Guid>();
            public List<string> DisabledGuiIDList { get; } = new List<string>();
            public List<Guid> ForbiddenCompanyList { get; } = new List<Guid>();
            public List<Guid> ForbiddenProductsList { get; } = new List<Guid>();
            public Guid ProductType { get; set; }
        }

        public ExportImportTests()
        {
            // CreateDirectory also creates the test folder above the export subfolder.
            Directory.CreateDirectory(Path.Combine(folder, "export"));
            SqlCeProviderFactory.Register();
            // The user database path and the exported file name are static, so each test sets them
            // again before any export or import.
            ConfigInfo.DbUserPath = Path.Combine(folder, "user.sdf");
            ConfigInfo.DbFile = "exported.sdf";
        }

        public void Dispose()
        {
            // The whole folder, with both databases and the export, is removed after each test.
            Directory.Delete(folder, true);
        }

        /// <summary>A product database in the updater's table layout with one module.</summary>
        private void NewUserDatabase(DateTime updatedAt, string module)
        {
            // File.Delete does nothing when the file is missing, so the first call of a test
            // works; the second call drops the database that was just exported.
            File.Delete(ConfigInfo.DbUserPath);
            using (var engine = new SqlCeEngine("Data Source=" + ConfigInfo.DbUserPath))
            {
                engine.CreateDatabase();
            }
            // Only the tables and columns these statements name are created; every table gets a
            // Name and UpdatedAt column where the statement lists them.
            var statements = new List<string>
            {
                "CREATE TABLE ALSAVEX_DBINFO (Major INT, Minor INT, UpdatedAt DATETIME)",
                "CREATE TABLE PV_Company (ProductID UNIQUEIDENTIFIER PRIMARY KEY, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
                "CREATE TABLE PV_Module (ProductID UNIQUEIDENTIFIER PRIMARY KEY, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME, ModuleTypeID UNIQUEIDENTIFIER, CompanyName NVARCHAR(100), PV_CompanyID UNIQUEIDENTIFIER)",
                "CREATE TABLE CMN_PackageContent (ProductID UNIQUEIDENTIFIER, ProductGuid UNIQUEIDENTIFIER, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
                "CREATE TABLE INV_GridConnected (ProductID UNIQUEIDENTIFIER PRIMARY KEY, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
                "CREATE TABLE UTL_Company (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ProductGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
                "CREATE TABLE ELE_Tariff (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ELE_CompanyID UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
                "CREATE TABLE ELE_TariffNumber (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ELE_TariffID UNIQUEIDENTIFIER)",
                "CREATE TABLE ITM_TypeModule (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ITM_ProductID UNIQUEIDENTIFIER, ProductGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
            };
            // These tables only need to exist, with an ID and a product GUID each; they stay
            // empty.
            foreach (var table in new[] { "INV_Bidirectional", "BAT_Battery", "GENE_Generator", "STE_SubRegion", "SHA_Shading", "ITM_Type", "ITM_Oehb", "ITM_OehbPrice", "ITM_Combo" })
            {
                statements.Add("CREATE TABLE " + table + " (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ProductGuid UNIQUEIDENTIFIER)");
            }
            using (var connection = new SqlCeConnection("Data Source=" + ConfigInfo.DbUserPath))
            {
                connection.Open();
                foreach (var statement in statements)
                {
                    new SqlCeCommand(statement, connection).ExecuteNonQuery();
                }
                // The database info row carries version 3.5 and the same date as the module; the
                // exported database gets a later date than the replacement.
                var info = new SqlCeCommand("INSERT INTO ALSAVEX_DBINFO (Major, Minor, UpdatedAt) VALUES (3, 5, @updated)", connection);
                info.Parameters.AddWithValue("@updated", updatedAt);
                info.ExecuteNonQuery();
                // Each database holds one module with new product and record GUIDs, so the
                // exported module never collides with the replacement's module by key.
                var insert = new SqlCeCommand("INSERT INTO PV_Module (ProductID, RecordGuid, Name, UpdatedAt, ModuleTypeID, CompanyName, PV_CompanyID) VALUES (@id, @record, @name, @updated, @type, 'Sunworks', @company)", connection);
                insert.Parameters.AddWithValue("@id", Guid.NewGuid());
                insert.Parameters.AddWithValue("@record", Guid.NewGuid());
                insert.Parameters.AddWithValue("@name", module);
                insert.Parameters.AddWithValue("@updated", updatedAt);
                insert.Parameters.AddWithValue("@type", DBProductTypeInfo.PvModuleId);
                insert.Parameters.AddWithValue("@company", companyId);
                insert.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Sorting by name makes the asserted order alphabetical, independent of the order in which
        /// the import inserted rows.
        /// </summary>
        private static List<string> ModuleNames()
        {
            var names = new List<string>();
            using (var connection = new SqlCeConnection("Data Source=" + ConfigInfo.DbUserPath))
            {
                connection.Open();
                using (var reader = new SqlCeCommand("SELECT Name FROM PV_Module ORDER BY Name", connection).ExecuteReader())
                {
                    while (reader.Read())
                    {
                        names.Add(reader.GetString(0));
                    }
                }
            }
            return names;
        }

        /// <summary>
        /// The export writes into the export subfolder; exactly one message is required, and the
        /// returned path is built from ConfigInfo.DbFile in that folder.
        /// </summary>
        private string Export()
        {
            var view = new ExportView();
            var presenter = new DBExportPresenter { Directory = Path.Combine(folder, "export"), IDBExportView = view };
            presenter.ExportFile();
            Assert.Single(view.Messages);
            return Path.Combine(folder, "export", ConfigInfo.DbFile);
        }

        /// <summary>The import presenter as PVDBViewLoader.ImportDb sets it up (the class is internal).</summary>
        private static IDBImportPresenter Importer(string file, ImportView view, Progress progress, IConstraintManager constraints)
        {
            // The presenter is fetched by its full type name from the assembly that holds
            // DBExportPresenter; GetType returns null for an unknown name, and CreateInstance then
            // throws.
            var type = typeof(DBExportPresenter).Assembly.GetType("QuareTix.PV.Main.DBImport.DBImportPresenter");
            var presenter = (IDBImportPresenter)Activator.CreateInstance(type);
            // The collaborators are set through reflection under their property names, in the way
            // PVDBViewLoader.ImportDb sets them.
            type.GetProperty("View").SetValue(presenter, view);
            type.GetProperty("IDBUpdateProgress").SetValue(presenter, progress);
            type.GetProperty("IConstraintManager").SetValue(presenter, constraints);
            type.GetProperty("IFeaturesManager").SetValue(presenter, new Features());
            presenter.FileName = file;
            return presenter;
        }

        [Fact]
        public void ExportedDatabaseIsImportedBackIntoANewUserDatabase()
        {
            // The database that is exported holds the module "SW 250" and the later date.
            NewUserDatabase(new DateTime(2016, 1, 1), "SW 250");
            string exported = Export();
            Assert.True(File.Exists(exported));
            // The user database is then rebuilt with only "My module 200" and an earlier date, as
            // if it had been replaced.
            NewUserDatabase(new DateTime(2015, 1, 1), "My module 200");
            var view = new ImportView();
            var progress = new Progress();

            Importer(exported, view, progress, new Constraints()).ImportFile();

            // The user's own module is kept and the exported one is added, giving both names in
            // alphabetical order.
            Assert.Equal(new[] { "My module 200", "SW 250" }, ModuleNames());
            Assert.Equal(new[] { Properties.Resources.RS_DatenbankErfolgreichImportiert }, view.Messages);
            // The imported module's name must appear among the lines reported to the progress
            // view.
            Assert.Contains("SW 250", progress.Infos);
        }

        [Fact]
        public void ModuleOfAForbiddenManufacturerIsNotReported()
        {
            NewUserDatabase(new DateTime(2016, 1, 1), "SW 250");
            string exported = Export();
            NewUserDatabase(new DateTime(2015, 1, 1), "My module 200");
            var constraints = new Constraints();
            // The module's manufacturer is forbidden for the PV module type, through the item that
            // GetItem returns for it.
            constraints.ForbiddenCompanyList.Add(companyId);
            var progress = new Progress();

            Importer(exported, new ImportView(), progress, constraints).ImportFile();

            // Only the report is checked: the module of a forbidden manufacturer must not be
            // listed among the progress lines.
            Assert.DoesNotContain("SW 250", progress.Infos);
        }
    }
}
