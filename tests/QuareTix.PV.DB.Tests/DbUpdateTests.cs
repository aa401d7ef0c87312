/*
 * Covers three database upgrade paths on SQL CE files created in a per-instance temp folder.
 * NewDatabase builds minimal old-layout or current-layout tables for Db31To35Converter; the two
 * layouts differ only in the type of fkCellTypID. NewProductDatabase builds the table set and
 * version row used for an SqlCeUpdater update. A PvDbContext over an empty file feeds a DataTable
 * to the private AccessImporter30 import method by reflection. Dispose deletes the whole folder,
 * so every connection must be closed by then.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlServerCe;
using System.IO;
using System.Reflection;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using Xunit;

namespace QuareTix.PV.DB.Tests
{
    /// <summary>
    /// A former 3.1 user database converted into the current one (Db31To35Converter); a user's
    /// product database updated from a shipped one (SqlCeUpdater); a catalogue's modules read into it (AccessImporter30).
    /// </summary>
    public sealed class DbUpdateTests : IDisposable
    {
        private readonly string folder = Path.Combine(Path.GetTempPath(), "pvconv-" + Guid.NewGuid().ToString("N"));

        public DbUpdateTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Returns the connection still open; the caller owns and disposes it, which the test does
        /// with using. cellType is INT for the old layout and UNIQUEIDENTIFIER for the new one.
        /// </summary>
        private SqlCeConnection NewDatabase(string name, string cellType, params string[] statements)
        {
            string file = Path.Combine(folder, name);
            using (var engine = new SqlCeEngine("Data Source=" + file))
            {
                engine.CreateDatabase();
            }
            var connection = new SqlCeConnection("Data Source=" + file);
            connection.Open();
            // The four base tables are created first so that the extra statements can insert into
            // them.
            foreach (var statement in new[]
            {
                "CREATE TABLE common_Company (NodeName UNIQUEIDENTIFIER PRIMARY KEY, ROW_TIMESTAMP DATETIME, LongName NVARCHAR(100))",
                "CREATE TABLE Products_PVCell (ID UNIQUEIDENTIFIER PRIMARY KEY, NodeName UNIQUEIDENTIFIER, ROW_TIMESTAMP DATETIME, LongName NVARCHAR(100), fkCompanyID UNIQUEIDENTIFIER, fkCellTypID " + cellType + ")",
                "CREATE TABLE Products_Laderegler (ID UNIQUEIDENTIFIER PRIMARY KEY, fkCompanyID UNIQUEIDENTIFIER)",
                "CREATE TABLE Products_Battery (ID UNIQUEIDENTIFIER PRIMARY KEY, fkCompanyID UNIQUEIDENTIFIER)",
            })
            {
                new SqlCeCommand(statement, connection).ExecuteNonQuery();
            }
            foreach (var statement in statements)
            {
                new SqlCeCommand(statement, connection).ExecuteNonQuery();
            }
            return connection;
        }

        /// <summary>
        /// Returns the first column of the first row, or null when there is none.
        /// </summary>
        private static object Scalar(SqlCeConnection connection, string sql)
        {
            return new SqlCeCommand(sql, connection).ExecuteScalar();
        }

        [Fact]
        public void FormerCompanyIsConvertedWithItsCellsAndBatteriesOnce()
        {
            // Known exists in both databases and Former only in the old one, together with a cell
            // of cell type 1 and a battery that both reference Former.
            Guid known = Guid.NewGuid(), former = Guid.NewGuid(), cell = Guid.NewGuid();
            string company = "INSERT INTO common_Company VALUES ('{0}', '2010-01-01 10:00:00', '{1}')";
            using (var conn31 = NewDatabase("old.sdf", "INT",
                string.Format(company, known, "Known"),
                string.Format(company, former, "Former"),
                string.Format("INSERT INTO Products_PVCell VALUES ('{0}', '{0}', '2010-01-01 10:00:00', 'Cell', '{1}', 1)", cell, former),
                string.Format("INSERT INTO Products_Battery VALUES ('{0}', '{1}')", Guid.NewGuid(), former)))
            using (var conn35 = NewDatabase("new.sdf", "UNIQUEIDENTIFIER", string.Format(company, known, "Known")))
            {
                var messages = new List<string>();
                // The handler collects every message the converter reports, so the test can look
                // for 'Former' among them.
                var converter = new Db31To35Converter(conn31, conn35, (s, e) => messages.AddRange(e.Messages));

                converter.ConvertAll();

                // Two companies means Known was not copied a second time and Former was added; the
                // single battery shows Former's battery came across once.
                Assert.Equal(2L, Convert.ToInt64(Scalar(conn35, "SELECT COUNT(*) FROM common_Company")));
                Assert.Equal(1L, Convert.ToInt64(Scalar(conn35, "SELECT COUNT(*) FROM Products_Battery")));
                // The integer cell type 1 must arrive as the GUID that PVCellTypNames gives for 1,
                // compared as text.
                Assert.Equal(PVCellTypNames.GetGuidForCellType(1).ToString(), Convert.ToString(Scalar(conn35, "SELECT fkCellTypID FROM Products_PVCell")));
                Assert.Contains("Former", messages);
            }
        }

        /// <summary>
        /// 'CREATE TABLE' is prepended to each entry in the loop, and the 14 generic tables share
        /// one ProductID, Name, UpdatedAt layout.
        /// </summary>
        private string NewProductDatabase(string name, int minor, DateTime updatedAt)
        {
            string file = Path.Combine(folder, name);
            using (var engine = new SqlCeEngine("Data Source=" + file))
            {
                engine.CreateDatabase();
            }
            using (var connection = new SqlCeConnection("Data Source=" + file))
            {
                connection.Open();
                var statements = new List<string>
                {
                    "ALSAVEX_DBINFO (Major INT, Minor INT, UpdatedAt DATETIME)",
                    "PV_Module (ProductID UNIQUEIDENTIFIER PRIMARY KEY, Name NVARCHAR(100), UpdatedAt DATETIME, ModuleTypeID UNIQUEIDENTIFIER, CompanyName NVARCHAR(100), PV_CompanyID UNIQUEIDENTIFIER)",
                    "ELE_TariffNumber (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ELE_TariffID UNIQUEIDENTIFIER)",
                    "ITM_TypeModule (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ITM_ProductID UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
                };
                foreach (var table in new[] { "PV_Company", "CMN_PackageContent", "INV_GridConnected", "UTL_Company", "ELE_Tariff", "INV_Bidirectional",
                    "BAT_Battery", "GENE_Generator", "STE_SubRegion", "SHA_Shading", "ITM_Type", "ITM_Oehb", "ITM_OehbPrice", "ITM_Combo" })
                {
                    statements.Add(table + " (ProductID UNIQUEIDENTIFIER PRIMARY KEY, Name NVARCHAR(100), UpdatedAt DATETIME)");
                }
                foreach (var statement in statements)
                {
                    new SqlCeCommand("CREATE TABLE " + statement, connection).ExecuteNonQuery();
                }
                // One version row holding major 5, the given minor and the date as yyyy-MM-dd, for
                // example 2016-01-01 for the shipped file.
                new SqlCeCommand(string.Format("INSERT INTO ALSAVEX_DBINFO VALUES (5, {0}, '{1:yyyy-MM-dd}')", minor, updatedAt), connection).ExecuteNonQuery();
            }
            return file;
        }

        [Fact]
        public void UsersCompaniesAreKeptByAnUpdate()
        {
            string user = NewProductDatabase("user.sdf", 1, new DateTime(2015, 1, 1));
            // The shipped file has the higher minor (2 against 1) and the later date.
            string shipped = NewProductDatabase("shipped.sdf", 2, new DateTime(2016, 1, 1));
            using (var connection = new SqlCeConnection("Data Source=" + user))
            {
                connection.Open();
                new SqlCeCommand(string.Format("INSERT INTO UTL_Company VALUES ('{0}', 'My utility', '2015-03-01')", Guid.NewGuid()), connection).ExecuteNonQuery();
                new SqlCeCommand(string.Format("INSERT INTO PV_Company VALUES ('{0}', 'My modules', '2015-03-01')", Guid.NewGuid()), connection).ExecuteNonQuery();
            }

            new SqlCeUpdater(shipped, user, null).DoUpdate();

            using (var connection = new SqlCeConnection("Data Source=" + user))
            {
                connection.Open();
                // The shipped file has no company rows, so the only names left must be the user's
                // own.
                Assert.Equal("My utility", Scalar(connection, "SELECT Name FROM UTL_Company"));
                Assert.Equal("My modules", Scalar(connection, "SELECT Name FROM PV_Company"));
            }
        }
    
        [Fact]
        public void AModuleRowWithoutItsManufacturerFailsTheImport()
        {
            // The file is created and the provider registered before the context opens it through
            // an EF connection string naming the model's metadata resources.
            string file = Path.Combine(folder, "products.sdf");
            new SqlCeEngine("Data Source=" + file).CreateDatabase();
            SqlCeProviderFactory.Register();
            using (var context = new PvDbContext("metadata=res://*/EfModel.csdl|res://*/EfModel.ssdl|res://*/EfModel.msl;provider=System.Data.SqlServerCe.3.5;provider connection string=\"Data Source=" + file + "\""))
            {
                EmptyDatabase.CreateTables(context);
                var modules = new DataTable();
                foreach (var column in new[] { "GUID", "Typ", "herstellerGuid", "Zelltyp" })
                {
                    modules.Columns.Add(column);
                }
                // One module row whose herstellerGuid matches no company in the freshly created
                // tables.
                modules.Rows.Add(Guid.NewGuid().ToString(), "Module", Guid.NewGuid().ToString(), "1");
                // If the private method is renamed or its parameters change, GetMethod returns
                // null and the call below fails with a NullReferenceException instead of the
                // expected wrapper.
                var import = typeof(AccessImporter30).GetMethod("ImportModulesFromDataTable", BindingFlags.NonPublic | BindingFlags.Instance);

                // Reflection wraps anything the invoked method throws in
                // TargetInvocationException; the inner exception is the one the import raised.
                var error = Assert.Throws<TargetInvocationException>(() => import.Invoke(new AccessImporter30(context, "catalogue.mdb"), new object[] { modules }));
                Assert.IsType<NullReferenceException>(error.InnerException);
            }
        }
    }
}
