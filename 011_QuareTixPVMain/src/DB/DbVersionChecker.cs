/*
 * Checks whether a database file has the version the caller expects. ReadVersion opens the SQL
 * Server Compact file and returns 1.0 when no DBVersion table exists. Otherwise it joins the two
 * integers of the first row into one number. DbHasAllowedVersion compares that number with Version
 * and turns every failure into false.
 */
using System;
using System.Data.SqlServerCe;
using System.Globalization;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.DB
{
    /// <summary>
    /// Tells whether a database file has the version this program works with: the DBVersion record
    /// (Version.MinorVersion, e.g. 3 and 5 for 3.5). A database without that table (the consumption
    /// database) counts as version 1.0.
    /// </summary>
    public class DbVersionChecker : IDBVersionChecker
    {
        /// <summary>
        /// The expected version, e.g. 3.5, must be set before DbHasAllowedVersion is called. Its
        /// default of 0 matches only an empty DBVersion table.
        /// </summary>
        public double Version { get; set; }

        public bool DbHasAllowedVersion(string fileName)
        {
            // Any exception while opening or querying the file gives false instead of reaching the
            // caller.
            try
            {
                // A tolerance is used because both values are doubles: 3.5 read from the file and
                // 3.5 set by the caller compare equal within 0.001.
                return Math.Abs(ReadVersion(fileName) - Version) < 0.001;
            }
            catch (Exception)
            {
                return false;
            }
        }

        private static double ReadVersion(string fileName)
        {
            using (var connection = new SqlCeConnection("Data Source=" + fileName))
            {
                connection.Open();
                using (var command = connection.CreateCommand())
                {
                    command.CommandText = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'DBVersion'";
                    if (Convert.ToInt32(command.ExecuteScalar()) == 0)
                    {
                        return 1.0;
                    }
                    command.CommandText = "SELECT [Version], [MinorVersion] FROM [DBVersion]";
                    using (var reader = command.ExecuteReader())
                    {
                        if (!reader.Read())
                        {
                            // An existing but empty DBVersion table reads as 0.
                            return 0;
                        }
                        // The invariant culture makes the joined text parse with a dot even where
                        // the decimal separator is a comma. Version 3 and MinorVersion 5 give
                        // "3.5", which is 3.5.
                        return double.Parse(reader.GetInt32(0) + "." + reader.GetInt32(1), CultureInfo.InvariantCulture);
                    }
                }
            }
        }
    }
}
