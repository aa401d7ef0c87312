// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
using System.IO;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    /// <summary>Maintenance of a database file: creating it, and compacting it (VACUUM).</summary>
    public sealed class SqlCeEngine : IDisposable
    {
        public SqlCeEngine()
        {
        }

        public SqlCeEngine(string connectionString)
        {
            LocalConnectionString = connectionString;
        }

        public string LocalConnectionString { get; set; }

        public void CreateDatabase()
        {
            string file = DataSource(LocalConnectionString);
            // An existing file raises IOException here, whereas SQL Compact raises SqlCeException.
            if (File.Exists(file))
                throw new IOException("The database file already exists: " + file);
            SqliteConnection.CreateFile(file);
        }

        /// <summary>Compacts the database in place, or into the file that <paramref name="destConnectionString"/> names.</summary>
        public void Compact(string destConnectionString)
        {
            string source = DataSource(LocalConnectionString);
            // Only the Data Source of destConnectionString is used: a password, encryption or
            // other setting in it is dropped, whereas SQL Compact applies them to the compacted
            // file.
            string target = string.IsNullOrEmpty(destConnectionString) ? source : DataSource(destConnectionString);
            using (var connection = new SqlCeConnection(LocalConnectionString))
            {
                connection.Open();
                using (var command = new SqliteCommand("VACUUM", connection.Inner))
                {
                    if (!string.Equals(Path.GetFullPath(source), Path.GetFullPath(target), StringComparison.Ordinal))
                    {
                        command.CommandText = "VACUUM INTO @target";
                        command.Parameters.Add(new SqliteParameter("@target", target));
                    }
                    command.ExecuteNonQuery();
                }
            }
        }

        private static string DataSource(string connectionString)
        {
            var builder = new Common.DbConnectionStringBuilder { ConnectionString = SqlCeConnection.ToSqlite(connectionString) };
            return builder.ContainsKey("Data Source") ? builder["Data Source"].ToString() : string.Empty;
        }

        public void Dispose()
        {
        }
    }
}
