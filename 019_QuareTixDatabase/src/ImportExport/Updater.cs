/*
 * Applies a zipped update package to a SQL Server Compact database and reports on products changed
 * after a given time. An update first extracts every entry of the package into the user temp
 * folder and requires a schedule.txt among them. It then exports user-defined products to a temp
 * file and runs each script listed in the schedule, in order, as GO-separated batches on one open
 * connection, deleting each script afterwards. Finally it imports the user data back and compacts
 * the database. ExtractZipFile must run before RunDatabaseUpdate, and both depend on the same temp
 * folder and file names. The query methods build a connection string from DatabaseFilename and
 * Password and read product, company and type names per product table.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using QuareTix.Database.Helper;
using QuareTix.Database.Interfaces;
using Ionic.Zip;
using QuareTix.Database.Entity;

namespace QuareTix.Database.ImportExport
{
    /// <summary>
    /// Exposed to COM; failures are raised as COMException with a numeric error code, which COM
    /// callers receive as the HRESULT.
    /// </summary>
    [ComVisible(true)]
    public class Updater : IParameterlessConstructor<Updater>
    {
        #region Constants: Updater

        /// <summary>
        /// Must be present in every package; ExtractZipFile deletes any old copy before extracting,
        /// and RunDatabaseUpdate deletes it after the scripts have run.
        /// </summary>
        private const string ScheduleFile = @"schedule.txt";
        /// <summary>
        /// Holds the user-defined products between their export before the scripts and their import
        /// after them.
        /// </summary>
        private const string TempUserProductsFile = @"temp_user_products.db";

        #endregion

        #region Private members

        /// <summary>
        /// Captured once per instance; every extracted file, the schedule and the user data file
        /// live directly in this folder.
        /// </summary>
        private readonly String _tempFolder = Path.GetTempPath();

        /// <summary>
        /// Maps each product type key to the table joined in GetUpdatedProductsFromTable; its key
        /// set also fixes which types GetUpdatedProducts scans.
        /// </summary>
        private static IDictionary<string, string> ProducttableDict = new Dictionary<string, string>()
        {
            {"AirCollector", "AirCollector_Luftkollektoren"},
            {"Boiler", "Boiler_Kessel"},
            {"Collector", "Collector_Kollektoren"},
            {"Heatpump", "Heatpump_Waermepumpen"}
        };

        /// <summary>
        /// Same keys as ProducttableDict; the value becomes ComponentUpdateInfo.ProductType for
        /// each row read.
        /// </summary>
        private static IDictionary<string, string> ProductnameDict = new Dictionary<string, string>
        {
            {"AirCollector", "Luftkollektor"},
            {"Boiler", "Kessel"},
            {"Collector", "Kollektor"},
            {"Heatpump", "Wärmepumpe"}
        };

        #endregion

        #region Public properties

        #region UpdateFilename

        private string _updateFilename;

        /// <summary>
        /// Path of the zip package; it must name an existing file before either UpdateDatabase
        /// runs, or extraction throws.
        /// </summary>
        public string UpdateFilename
        {
            get { return _updateFilename; }
            set { _updateFilename = value; }
        }

        #endregion

        #region DatabaseFilename

        private string _databaseFilename;

        /// <summary>
        /// Together with Password, used to build the connection string for the instance
        /// UpdateDatabase and all query methods.
        /// </summary>
        public string DatabaseFilename
        {
            get { return _databaseFilename; }
            set {
                _databaseFilename = value;
            }
        }

        #endregion

        #region Password

        private string _password;

        public string Password
        {
            get { return _password; }
            set { _password = value; }
        }

        #endregion

        #region UserDataFile

        public string UserDataFile
        {
            get { return Path.Combine(TempFolder, TempUserProductsFile); }
        }

        #endregion

        #region TempFolder

        public string TempFolder
        {
            get { return _tempFolder; }
        }

        #endregion

        #endregion

        #region Public methods

        /// <summary>
        /// Updates database.
        /// </summary>
        /// <param name="sessionFactory">The session factory.</param>
        /// <param name="updateFile">The update file.</param>
        public static void UpdateDatabase(NHibernateSessionFactory sessionFactory, string updateFile)
        {
            // Only UpdateFilename is set here; the connection comes from the supplied session
            // factory instead of DatabaseFilename and Password.
            var updater = new Updater {UpdateFilename = updateFile};
            updater.ExtractZipFile();
            updater.RunDatabaseUpdate(sessionFactory);
        }

        /// <summary>
        /// Gets the database schema version.
        /// </summary>
        /// <returns></returns>
        public string GetDatabaseSchemaVersion()
        {
            return GetDatabaseVersionWithConnectionString(MiscDatabaseFunctions.BuildSqlCeConnectionString(DatabaseFilename, Password));
        }

        /// <summary>
        /// Gets the database version with connection string.
        /// </summary>
        /// <param name="connectionString">The connection string.</param>
        /// <returns></returns>
        public static string GetDatabaseVersionWithConnectionString(string connectionString)
        {
            // Formatted with the invariant culture so the returned text does not depend on the
            // caller's locale settings.
            return new DatabaseInfo(connectionString).SchemaVersion.ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Gets the most recent product update.
        /// </summary>
        /// <returns></returns>
        public DateTime GetMostRecentProductUpdate()
        {
            return new DatabaseInfo(MiscDatabaseFunctions.BuildSqlCeConnectionString(DatabaseFilename, Password)).MostRecentProductDate;
        }

        /// <summary>
        /// Instance variant: opens a new session factory from DatabaseFilename and Password instead
        /// of taking one.
        /// </summary>
        public void UpdateDatabase()
        {
            ExtractZipFile();
            RunDatabaseUpdate(new NHibernateSessionFactory(DatabaseFilename, Password));
        }

        #endregion

        #region: Private helper functions: ExtractZipFile

        private void ExtractZipFile()
        {
            if (!File.Exists(UpdateFilename))
                throw new COMException(String.Format("File not exists! File: \"{0}\"", UpdateFilename), 517);

            // Removing a leftover schedule first means the existence check after extraction passes
            // only if this package supplied one; File.Delete does nothing when the file is absent.
            File.Delete(Path.Combine(_tempFolder, ScheduleFile));
            using (var zip = new ZipFile(UpdateFilename))
            {
                if (zip.Count == 0)
                    throw new COMException("Import file contains no data to import!", 513);

                // Every entry is checked before extraction; a name that resolves outside the temp
                // folder throws a COMException and stops the loop, leaving entries extracted so
                // far on disk.
                foreach (var item in zip)
                {
                    GetPathInTempFolder(item.FileName);
                    // Existing files of the same name are overwritten, so files from an earlier
                    // package do not block this one.
                    item.Extract(_tempFolder, ExtractExistingFileAction.OverwriteSilently);
                }
            }
            if (!File.Exists(Path.Combine(_tempFolder, ScheduleFile)))
                throw new COMException("File schedule.txt is missing!", 514);
        }

        private string GetPathInTempFolder(string fileName)
        {
            // The folder is normalised and given a trailing separator, so a sibling folder such as
            // Temp2 cannot pass the prefix test meant for Temp.
            var baseFolder = Path.GetFullPath(_tempFolder);
            if (!baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()))
                baseFolder += Path.DirectorySeparatorChar;
            var fullPath = Path.GetFullPath(Path.Combine(baseFolder, fileName));
            if (!fullPath.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase))
                throw new COMException(String.Format("Invalid file name in update package! File: \"{0}\"", fileName), 513);
            return fullPath;
        }

        #endregion

        #region: Private helper functions: TidyDatabase

        private void TidyDatabase(String connectionString)
        {
            using (var engine = new SqlCeEngine(connectionString))
            {
                // Compact with a null argument rebuilds the database file in place, after all
                // scripts and the user data import have changed it.
                engine.Compact(null);
            }
        }

        #endregion

        #region: Private helper functions: RunDatabaseUpdate

        private void RunDatabaseUpdate(NHibernateSessionFactory sessionFactory)
        {
            // User-defined products are saved to UserDataFile before any script runs, so they can
            // be imported again after the scripts change the tables.
            Marshaller.ExportUserdefiniedProducts(UserDataFile, sessionFactory, true);

            using (var conn = new SqlCeConnection(sessionFactory.GetConnectionString()))
            {
                conn.Open();

                string line, tline;
                // Each remaining line names a script file in the temp folder. Scripts run one
                // after another in file order on the same open connection. A failing script throws
                // out of the loop, leaving later scripts and the schedule on disk.
                string[] lines = File.ReadAllLines(Path.Combine(_tempFolder, ScheduleFile));
                for (int i = 0; i < lines.Length; i++)
                {
                    line = lines[i];
                    tline = line.Trim();
                    if (string.IsNullOrEmpty(tline) || (tline[0] == '#'))
                        continue;
                    ExecuteStatementsInFile(conn, tline);
                    // A script file is deleted only after all of its batches have run.
                    File.Delete(GetPathInTempFolder(tline));
                }
            }
            File.Delete(Path.Combine(_tempFolder, ScheduleFile));
            
            // must be done AFTER updating all other content, just because user defined companies and products can reference default companies/products
            Marshaller.ImportUserData(UserDataFile, sessionFactory);
            // Runs last, after the user data import, so the compacted file holds the final state.
            TidyDatabase(sessionFactory.GetConnectionString());
        }

        private void ExecuteStatementsInFile(SqlCeConnection conn, string fileName)
        {
            using (var file = File.OpenText(GetPathInTempFolder(fileName)))
            {
                var stmt = new System.Text.StringBuilder(10000);
                while (!file.EndOfStream)
                {
                    var line = file.ReadLine().Trim();
                    if (string.IsNullOrEmpty(line))
                        continue;
                    // A line that is exactly GO in any case, after trimming, ends a batch and
                    // sends everything collected since the previous GO as one command; the GO line
                    // itself is never sent. Lines after the last GO are collected but not
                    // executed.
                    if (line.Equals("GO", StringComparison.OrdinalIgnoreCase))
                    {
                        var sqlSTmt = string.Empty;
                        try
                        {
                            using (var cmd = conn.CreateCommand())
                            {
                                sqlSTmt = stmt.ToString();
                                cmd.CommandText = sqlSTmt;
                                cmd.ExecuteNonQuery();
                            }
                            // The buffer is emptied only after success; on failure the exception
                            // leaves the method anyway.
                            stmt.Remove(0, stmt.Length);
                        }
                        catch (Exception ex)
                        {
                            // Any exception, not only SQL errors, is rethrown as a COMException
                            // whose message carries the original message and the full batch text.
                            throw new COMException(String.Format("SQL error! Error: {0}", ex.Message + "\r\n" + sqlSTmt), 516);
                        }
                        continue;
                    }
                    stmt.Append(line);
                    // Rejoining with a newline keeps a -- comment in the script from swallowing
                    // the following line.
                    stmt.Append(Environment.NewLine);
                }
            }
        }

        #endregion

        #region: Private helper functions: GetUpdatedProducts

        /// <summary>
        /// utility method: retrieves updated products of a given type
        /// </summary>
        /// <param name="updatedAfter">get updates only after a given date</param>
        /// <param name="command">command object to use</param>
        /// <param name="products">List of products the produdcts should be added to</param>
        /// <param name="productType">The product type.</param>
        /// <param name="table">The product table.</param>
        private static void GetUpdatedProductsFromTable(DateTime updatedAfter, SqlCeCommand command, IList products, string productType, string table)
        {
            // Only rows with UserDefined = 0 are read, and the type table is joined on ID, so only
            // products that also have a row in that table are returned. The table name is
            // concatenated into the SQL text, so it has to come from ProducttableDict.
            command.CommandText =
                "SELECT p.Name, comp.Name  FROM Common_Products as p JOIN Common_Companies as comp " + 
                "ON p.CompanyID = comp.ID JOIN " + table + " as c ON p.ID = c.ID WHERE p.UserDefined = "+
                "0 and p.UpdatedAt > @updatedAfter";
            // The cutoff is cut to whole seconds by removing Ticks modulo 10,000,000. For example,
            // 10:15:30.750 becomes 10:15:30.000, so a product updated at 10:15:30.400 is included.
            command.Parameters.AddWithValue("@updatedAfter", updatedAfter.AddTicks(-(updatedAfter.Ticks % TimeSpan.TicksPerSecond)));
            using (SqlCeDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    var info = new ComponentUpdateInfo
                                   {
                                       Name = reader.GetString(0) ?? String.Empty,
                                       CompanyName = reader.GetString(1) ?? String.Empty,
                                       ProductType = ProductnameDict[productType] ?? String.Empty
                                   };
                    products.Add(info);
                }
            }
        }


        /// <summary>
        /// method: retrieves products that have changed the database after a given date.
        /// updates for all file types avail. (collector, heatpump, boiler, aircollector)
        /// </summary>
        /// <param name="updatedAfter">The updated after.</param>
        /// <returns></returns>
        public ArrayList GetUpdatedProducts(DateTime updatedAfter)
        {
            // Rows from all four product tables are appended to one list in the dictionary's
            // enumeration order. Each call gets a fresh command, so the @updatedAfter parameter is
            // not added twice to one command.
            var products = new ArrayList();
            var connectionString = MiscDatabaseFunctions.BuildSqlCeConnectionString(DatabaseFilename, Password);
            using (var conn = new SqlCeConnection(connectionString))
            {
                conn.Open();

                // get within updates of all file types... collector, heatpump, boiler
                foreach (var dict in ProducttableDict)
                    GetUpdatedProductsFromTable(updatedAfter, conn.CreateCommand(), products, dict.Key, dict.Value);
            }
            return products;
        }

        public ArrayList GetUpdatedProductsByProducttype(DateTime updatedAfter, string producttype)
        {
            var products = new ArrayList();
            var connectionString = MiscDatabaseFunctions.BuildSqlCeConnectionString(DatabaseFilename, Password);
            using (var conn = new SqlCeConnection(connectionString))
            {
                conn.Open();

                // producttype must be a key such as Boiler; an unknown key throws
                // KeyNotFoundException before any query runs.
                GetUpdatedProductsFromTable(updatedAfter, conn.CreateCommand(), products, producttype, ProducttableDict[producttype]);
            }
            return products;
        }
        #endregion
    }
}
