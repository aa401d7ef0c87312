/*
 * Tests how SqlCeUpdater merges a shipped product database into the user's one. NewDatabase
 * creates a file with the Schema tables, the ProductTables and one ALSAVEX_DBINFO row holding
 * major 5, a minor and a date. AddRecord and Names write and read single tables, each on its own
 * connection. Each test builds a user file and a shipped file in the per-instance temp folder,
 * optionally edits them, calls DoUpdate and inspects the user file.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.IO;
using QuareTix.PV.DB;
using Xunit;

namespace QuareTix.PV.DB.Tests
{
    /// <summary>A shipped product database merged into the user's one (SqlCeUpdater).</summary>
    public sealed class SqlCeUpdaterTests : IDisposable
    {
        /// <summary>
        /// PV_Module gives its three extra columns defaults because AddRecord fills only ProductID,
        /// RecordGuid, Name and UpdatedAt; the other tables leave unset columns NULL.
        /// </summary>
        private static readonly string[] Schema =
        {
            "CREATE TABLE ALSAVEX_DBINFO (Major INT, Minor INT, UpdatedAt DATETIME)",
            "CREATE TABLE PV_Company (ProductID UNIQUEIDENTIFIER PRIMARY KEY, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
            "CREATE TABLE PV_Module (ProductID UNIQUEIDENTIFIER PRIMARY KEY, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME, "
                + "ModuleTypeID UNIQUEIDENTIFIER DEFAULT '00000000-0000-0000-0000-000000000000', CompanyName NVARCHAR(100) DEFAULT '', PV_CompanyID UNIQUEIDENTIFIER DEFAULT '00000000-0000-0000-0000-000000000000')",
            "CREATE TABLE CMN_PackageContent (ProductID UNIQUEIDENTIFIER, ProductGuid UNIQUEIDENTIFIER, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
            "CREATE TABLE INV_GridConnected (ProductID UNIQUEIDENTIFIER PRIMARY KEY, RecordGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
            "CREATE TABLE UTL_Company (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ProductGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
            "CREATE TABLE ELE_Tariff (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ELE_CompanyID UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
            "CREATE TABLE ELE_TariffNumber (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ELE_TariffID UNIQUEIDENTIFIER)",
            "CREATE TABLE ITM_TypeModule (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ITM_ProductID UNIQUEIDENTIFIER, ProductGuid UNIQUEIDENTIFIER, Name NVARCHAR(100), UpdatedAt DATETIME)",
        };

        /// <summary>
        /// These tables get only ProductID and ProductGuid, and no test here writes to them.
        /// </summary>
        private static readonly string[] ProductTables =
        {
            "INV_Bidirectional", "BAT_Battery", "GENE_Generator", "STE_SubRegion", "SHA_Shading", "ITM_Type", "ITM_Oehb", "ITM_OehbPrice", "ITM_Combo",
        };

        private readonly string folder = Path.Combine(Path.GetTempPath(), "pvupd-" + Guid.NewGuid().ToString("N"));

        public SqlCeUpdaterTests()
        {
            Directory.CreateDirectory(folder);
        }

        public void Dispose()
        {
            // This is a recursive delete; the helpers dispose their connections, so no file is
            // still open by then.
            Directory.Delete(folder, true);
        }

        private string NewDatabase(string name, int minor, DateTime updatedAt)
        {
            string file = Path.Combine(folder, name);
            using (var engine = new SqlCeEngine("Data Source=" + file))
            {
                engine.CreateDatabase();
            }
            var statements = new List<string>(Schema);
            foreach (var table in ProductTables)
            {
                // Each table in ProductTables gets a two-column layout, for example 'CREATE TABLE
                // BAT_Battery (ProductID ..., ProductGuid ...)'.
                statements.Add("CREATE TABLE " + table + " (ProductID UNIQUEIDENTIFIER PRIMARY KEY, ProductGuid UNIQUEIDENTIFIER)");
            }
            using (var connection = new SqlCeConnection("Data Source=" + file))
            {
                connection.Open();
                foreach (var statement in statements)
                {
                    new SqlCeCommand(statement, connection).ExecuteNonQuery();
                }
                // Parameters hand the minor and the date over as typed values instead of formatted
                // text.
                var info = new SqlCeCommand("INSERT INTO ALSAVEX_DBINFO (Major, Minor, UpdatedAt) VALUES (5, @minor, @updated)", connection);
                info.Parameters.AddWithValue("@minor", minor);
                info.Parameters.AddWithValue("@updated", updatedAt);
                info.ExecuteNonQuery();
            }
            return file;
        }

        /// <summary>
        /// Works only on tables that have all four columns: PV_Company, PV_Module,
        /// CMN_PackageContent and INV_GridConnected. Each row gets a new RecordGuid.
        /// </summary>
        private static void AddRecord(string file, string table, Guid id, string name, DateTime updatedAt)
        {
            using (var connection = new SqlCeConnection("Data Source=" + file))
            {
                connection.Open();
                var insert = new SqlCeCommand("INSERT INTO " + table + " (ProductID, RecordGuid, Name, UpdatedAt) VALUES (@id, @record, @name, @updated)", connection);
                insert.Parameters.AddWithValue("@id", id);
                insert.Parameters.AddWithValue("@record", Guid.NewGuid());
                insert.Parameters.AddWithValue("@name", name);
                insert.Parameters.AddWithValue("@updated", updatedAt);
                insert.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Reads every Name in the table in the database's sort order, opening and closing its own
        /// connection so the file is free for the next step.
        /// </summary>
        private static List<string> Names(string file, string table)
        {
            var names = new List<string>();
            using (var connection = new SqlCeConnection("Data Source=" + file))
            {
                connection.Open();
                using (var reader = new SqlCeCommand("SELECT Name FROM " + table + " ORDER BY Name", connection).ExecuteReader())
                {
                    while (reader.Read())
                    {
                        names.Add(reader.GetString(0));
                    }
                }
            }
            return names;
        }

        [Fact]
        public void NewerShippedDatabaseReplacesTheUsersOneAndKeepsTheUsersRecords()
        {
            string user = NewDatabase("user.sdf", 1, new DateTime(2015, 1, 1));
            AddRecord(user, "PV_Company", Guid.NewGuid(), "My Modules Ltd", new DateTime(2015, 3, 1));
            AddRecord(user, "PV_Module", Guid.NewGuid(), "My module 200", new DateTime(2015, 3, 1));
            // The shipped file has minor 2 and 2016, against the user's minor 1 and 2015.
            string shipped = NewDatabase("shipped.sdf", 2, new DateTime(2016, 1, 1));
            AddRecord(shipped, "PV_Company", Guid.NewGuid(), "Sunworks", new DateTime(2016, 1, 1));
            AddRecord(shipped, "PV_Module", Guid.NewGuid(), "SW 250", new DateTime(2016, 1, 1));

            new SqlCeUpdater(shipped, user, null).DoUpdate();

            // Both lists come in ORDER BY Name order: the user's record stays and the shipped one
            // is added.
            Assert.Equal(new[] { "My Modules Ltd", "Sunworks" }, Names(user, "PV_Company"));
            Assert.Equal(new[] { "My module 200", "SW 250" }, Names(user, "PV_Module"));
        }

        [Fact]
        public void DatabasesOfDifferentMajorVersionsAreNotMerged()
        {
            string user = NewDatabase("user.sdf", 1, new DateTime(2015, 1, 1));
            string shipped = NewDatabase("shipped.sdf", 2, new DateTime(2016, 1, 1));
            using (var connection = new SqlCeConnection("Data Source=" + shipped))
            {
                connection.Open();
                // Only the major changes, 6 against the user's 5, while the minor and the date
                // still look newer.
                new SqlCeCommand("UPDATE ALSAVEX_DBINFO SET Major = 6", connection).ExecuteNonQuery();
            }

            // Assert.Throws matches the exact type, so DoUpdate must throw System.Exception
            // itself, not a subclass.
            Assert.Throws<Exception>(() => new SqlCeUpdater(shipped, user, null).DoUpdate());
            // The failed update leaves the user's PV_Company table as empty as it was when
            // created.
            Assert.Empty(Names(user, "PV_Company"));
        }
    }
}
