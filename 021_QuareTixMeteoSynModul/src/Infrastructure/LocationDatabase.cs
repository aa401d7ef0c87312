/*
 * Builds a SQL Server Compact location database on first use. It resolves the named connection
 * string and creates the database file if it does not exist yet. It then fills the file by running
 * an embedded script one line at a time. An unknown connection string name or an existing file
 * ends the call without any change.
 */
using System;
using System.Configuration;
using System.Data.SqlServerCe;
using System.IO;

namespace QuareTix.MeteoSynModul.Infrastructure
{
    /// <summary>
    /// Creates the location database of a connection string from meteosyn.sql (tables, countries and their map
    /// boundings) when its file is absent; the locations come from the climate files (WbvLocationModel.ReCreateDatabase).
    /// </summary>
    public static class LocationDatabase
    {
        public static void EnsureCreated(string connectionStringName, string dataDir)
        {
            var settings = ConfigurationManager.ConnectionStrings[connectionStringName];
            if (settings == null)
                return;
            // The placeholder is replaced by hand; for example, |DataDirectory|\loc.sdf with
            // dataDir C:\data becomes C:\data\loc.sdf.
            var connectionString = settings.ConnectionString.Replace("|DataDirectory|", dataDir);
            var builder = new System.Data.Common.DbConnectionStringBuilder { ConnectionString = connectionString };
            var file = Convert.ToString(builder["Data Source"]);
            // Where '/' is the path separator, backslashes from the configured path are turned
            // into slashes so that File.Exists finds the file.
            if (Path.DirectorySeparatorChar == '/')
                file = file.Replace('\\', '/');
            if (File.Exists(file))
                return;
            // CreateDirectory does nothing if the folder already exists.
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            using (var engine = new SqlCeEngine(connectionString))
                engine.CreateDatabase();
            string schema;
            using (var stream = typeof(LocationDatabase).Assembly.GetManifestResourceStream("QuareTix.MeteoSynModul.meteosyn.sql"))
            using (var reader = new StreamReader(stream))
                schema = reader.ReadToEnd();
            using (var connection = new SqlCeConnection(connectionString))
            {
                connection.Open();
                foreach (var line in schema.Split('\n'))
                {
                    // The trailing semicolon is cut because each command runs alone. Lines
                    // starting with -- are treated as comments and skipped.
                    var sql = line.Trim().TrimEnd(';');
                    if (sql.Length == 0 || sql.StartsWith("--"))
                        continue;
                    using (var cmd = new SqlCeCommand(sql, connection))
                        cmd.ExecuteNonQuery();
                }
            }
        }
    }
}
