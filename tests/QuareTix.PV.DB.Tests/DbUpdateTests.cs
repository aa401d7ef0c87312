using System;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.IO;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB;
using Xunit;

namespace QuareTix.PV.DB.Tests
{
    /// <summary>A former 3.1 user database converted into the current one (Db31To35Converter).</summary>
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

        private SqlCeConnection NewDatabase(string name, string cellType, params string[] statements)
        {
            string file = Path.Combine(folder, name);
            using (var engine = new SqlCeEngine("Data Source=" + file))
            {
                engine.CreateDatabase();
            }
            var connection = new SqlCeConnection("Data Source=" + file);
            connection.Open();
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

        private static object Scalar(SqlCeConnection connection, string sql)
        {
            return new SqlCeCommand(sql, connection).ExecuteScalar();
        }

        [Fact]
        public void FormerCompanyIsConvertedWithItsCellsAndBatteriesOnce()
        {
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
                var converter = new Db31To35Converter(conn31, conn35, (s, e) => messages.AddRange(e.Messages));

                converter.ConvertAll();

                Assert.Equal(2L, Convert.ToInt64(Scalar(conn35, "SELECT COUNT(*) FROM common_Company")));
                Assert.Equal(1L, Convert.ToInt64(Scalar(conn35, "SELECT COUNT(*) FROM Products_Battery")));
                Assert.Equal(PVCellTypNames.GetGuidForCellType(1).ToString(), Convert.ToString(Scalar(conn35, "SELECT fkCellTypID FROM Products_PVCell")));
                Assert.Contains("Former", messages);
            }
        }
    }
}
