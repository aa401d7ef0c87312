/*
 * Builds SQL Server Compact connection strings and, for tests, rewrites the newest product update
 * date. The builder checks its inputs before it composes the string. The reset runs two updates on
 * one connection, and their order matters: Common_Products is changed first, because its filter
 * reads max(MostRecentProductUpdateAt), which the second update then overwrites.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace QuareTix.Database
{
    public static class MiscDatabaseFunctions
    {
        public static string BuildSqlCeConnectionString(string databaseFile, string databasePassword)
        {
            // An empty path, or one naming no existing file, throws a COMException with error code
            // 515 before any connection is attempted.
            if (string.IsNullOrEmpty(databaseFile) || !File.Exists(databaseFile))
            {
                throw new COMException("Database file is missing!", 515);
            }

            if (string.IsNullOrEmpty(databasePassword))
            {
                throw new COMException("No password defined!", 521);
            }

            // Values are concatenated as given, so file "a.sdf" and password "pw" give "Data
            // Source=a.sdf;SSCE:Database Password=pw".
            return "Data Source=" + databaseFile + ";SSCE:Database Password=" + databasePassword;
        }


        /// <summary>
        /// Resets date of all products as being edited at and as last databse update.
        /// Function is for test purposes.
        /// </summary>
        /// <param name="connectionString">
        /// Databse connection string.
        /// </param>
        /// <param name="date">
        /// Date, e.g.. "2017-05-26"
        /// </param>
        public static void ResetDatabaseMostRecentUpdateDate(string connectionString, string date)
        {
            // Only the exact yyyy-MM-dd form parses; any other input throws FormatException before
            // the database is opened.
            var newDate = DateTime.ParseExact(date, "yyyy-MM-dd", new System.Globalization.CultureInfo("de-DE"));
            var newDateAsString = newDate.ToString("yyyy-MM-dd");
            using (var sqlCeConnection = new System.Data.SqlServerCe.SqlCeConnection(connectionString))
            {
                sqlCeConnection.Open();

                var cmd = string.Format("update Common_Products set UpdatedAt = '{0}' where UpdatedAt in (select max(MostRecentProductUpdateAt) from DatabaseUpdates)", newDateAsString);
                using (var sqlCmd = new System.Data.SqlServerCe.SqlCeCommand(cmd, sqlCeConnection))
                {
                    sqlCmd.ExecuteNonQuery();
                }

                // Only DatabaseUpdates rows holding the current maximum are rewritten, and their
                // Description records that the reset happened.
                cmd =
                    string.Format(
                        "update DatabaseUpdates set MostRecentProductUpdateAt = '{0}', Description = 'Note: MostRecentProductUpdateAt reseted for tests!' where MostRecentProductUpdateAt in (select max(MostRecentProductUpdateAt) from DatabaseUpdates)",
                        newDateAsString);
                using (var sqlCmd = new System.Data.SqlServerCe.SqlCeCommand(cmd, sqlCeConnection))
                {
                    sqlCmd.ExecuteNonQuery();
                }

            }
        }

    }
}
