/*
 * Reads metadata from the DatabaseUpdates table of a SQL Server Compact database. Each property
 * opens its own connection from the stored connection string, runs one query and reads the row
 * with the highest Version. Every read goes to the database, so two properties can see different
 * rows if the table changes between calls.
 */
using System;
using System.Data.SqlServerCe;

namespace QuareTix.Database
{
    public class DatabaseInfo
    {
        private readonly string _connectionString;

        /// <summary>
        /// constructor
        /// </summary>
        public DatabaseInfo(string connectionString)
        {
            _connectionString = connectionString;
        }

        /// <summary>
        /// The current version of the database.
        /// </summary>
        public int SchemaVersion
        {
            get
            {
                using (SqlCeConnection connection = new SqlCeConnection(_connectionString))
                {
                    connection.Open();
                    SqlCeCommand command = connection.CreateCommand();
                    // TOP(1) with a descending Version sort picks the newest update record. For
                    // stored versions 3, 5 and 7, this returns 7.
                    command.CommandText = "SELECT TOP(1) Version FROM DatabaseUpdates ORDER BY Version DESC";
                    SqlCeDataReader reader = command.ExecuteReader();

                    // An empty table gives no row, and this getter then throws its own exception
                    // instead of reading a value.
                    if (!reader.Read())
                        throw new Exception("No databae info available!");

                    // GetInt32 requires column 0 to be stored as an integer.
                    return reader.GetInt32(0);
                }
            }
        }

        /// <summary>
        /// The timestamp of the most recent product update, for example when installing new 
        /// product definitions.
        /// </summary>
        public DateTime MostRecentProductDate
        {
            get
            {
                using (SqlCeConnection connection = new SqlCeConnection(_connectionString))
                {
                    connection.Open();
                    SqlCeCommand command = connection.CreateCommand();
                    command.CommandText = "SELECT TOP(1) MostRecentProductUpdateAt FROM DatabaseUpdates ORDER BY Version DESC";
                    SqlCeDataReader reader = command.ExecuteReader();
                    // The result of Read is not checked here. On an empty table the GetDateTime
                    // call below throws a reader exception instead of a message like the one in
                    // SchemaVersion.
                    reader.Read();
                    return reader.GetDateTime(0);
                }
            }
        }

        /// <summary>
        /// The timestamp of the last database rebuild (full reset).
        /// </summary>
        public DateTime LastDatabaseRebuildAt
        {
            get
            {
                using (SqlCeConnection connection = new SqlCeConnection(_connectionString))
                {
                    connection.Open();
                    SqlCeCommand command = connection.CreateCommand();
                    // This reads the same newest-Version row as the other two properties, but in a
                    // separate query.
                    command.CommandText = "SELECT TOP(1) LastDatabaseRebuildAt FROM DatabaseUpdates ORDER BY Version DESC";
                    SqlCeDataReader reader = command.ExecuteReader();
                    reader.Read();
                    return reader.GetDateTime(0);
                }
            }
        }
    }
}
