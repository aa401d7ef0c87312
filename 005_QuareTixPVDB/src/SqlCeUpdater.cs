using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlServerCe;
using System.Data.SqlTypes;
using System.Linq;
using System.Diagnostics;
using System.IO;
using System.Security.AccessControl;
using System.Security.Principal;
using QuareTix.PV.Contracts;
using QuareTix.PV;
using Presets;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// This object facilitates merging a downloaded CE product database with a user's database
    /// </summary>
    public class SqlCeUpdater
    {
        // D E T E C T   D I F F E R E N C E S
        // Dictionaries for detecting differences between user defined products
        private Dictionary<Guid, Template> MasterDataSets = new Dictionary<Guid, Template>();
        private Dictionary<Guid, Template> UserDataSets = new Dictionary<Guid, Template>();
        private Dictionary<Guid, Template> NewDataSets = new Dictionary<Guid, Template>();

        private string SourceDBPath;
        private string DestDBPath;
        private int SourceVersionMajor;
        private int DestVersionMajor;
        private DateTime SourceCreatedDate;
        private DateTime DestCreatedDate;
        private int SourceVersionMinor = -1;
        private int DestVersionMinor = -1;
        /// <summary>
        /// Called once for every product that is updated
        /// </summary>
        private AlsavexUpdateEventHandler mAlsavexUpdateEventHandler = null;

        /// <summary>
        /// Constructor. Specifies the source (newly downloaded) and the destination database
        /// (the user's current database)
        /// </summary>
        /// <param name="sourceDbPath">Path to the new database</param>
        /// <param name="destDbPath">Path to the user's database</param>
        /// <param name="alsavexUpdateEventHandler">Event handler for the update progress</param>
        public SqlCeUpdater(string sourceDbPath, string destDbPath, AlsavexUpdateEventHandler alsavexUpdateEventHandler)
        {
            SourceDBPath = sourceDbPath;
            DestDBPath = destDbPath;
            mAlsavexUpdateEventHandler = alsavexUpdateEventHandler;
            // The handler is never null after construction, so the null check before reporting in
            // ReadMasterDataSets always passes.
            if (mAlsavexUpdateEventHandler == null)
            {
                mAlsavexUpdateEventHandler = new AlsavexUpdateEventHandler(SqlCeUpdater_OnUpdateProgress);
            }
        }

        /// <summary>
        /// Handles progress events during the pv database update
        /// </summary>
        /// <param name="c"></param>
        /// <param name="e"></param>
        void SqlCeUpdater_OnUpdateProgress(object c, AlsavexUpdateEventArgs e)
        {
            if (e.IsUserDefined == true)
            {
                // Aggregate throws InvalidOperationException when Messages is empty, so every
                // event raised here needs at least one message.
                Debug.WriteLine("Error updating user defined data due to: " + e.Messages.Aggregate((i, j) => i + " " + j));
            }
            else
            {
                Debug.WriteLine("Error updating master data due to: " + e.Messages.Aggregate((i, j) => i + " " + j));
            }
        }

        /// <summary>
        /// Returns true when the given table contains at least one row.
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="tableName"></param>
        /// <returns></returns>
        private bool IsTableEmpty(SqlCeConnection conn, string tableName)
        {
            // Create a SqlCeCommand
            using (SqlCeCommand cmd = new SqlCeCommand())
            {
                cmd.Connection = conn;
                string commandString = string.Format("SELECT COUNT(*) FROM {0}", tableName);
                cmd.CommandText = commandString;
                int theCount = Convert.ToInt32(cmd.ExecuteScalar());
                // True means the table has at least one row, despite the method name;
                // ImportDataFromProductTable returns early when this is false, so an empty table
                // is never queried.
                return theCount > 0;
            }
        }

        /// <summary>
        /// Creates a list of bracketed column names from the current reader
        /// </summary>
        /// <param name="reader1"></param>
        /// <returns></returns>
        private List<string> BuildColumnListFromCurrentTable(SqlCeDataReader reader1)
        {
            // Iterate over the fields (there are fieldcount fields)
            List<string> columnNames = new List<string>();

            for (int k = 0; k < reader1.FieldCount; k++)
            {
                columnNames.Add("[" + reader1.GetName(k) + "]");
            }
            return columnNames;
        }

        /// <summary>
        /// Reads the entries of the given table into the Dictionary called UserDataSets.
        /// </summary>
        /// <param name="conn"></param>
        /// <param name="tableName"></param>
        /// <param name="productTypeId"></param>
        private void PopCompanyDict(SqlCeConnection conn, string tableName, Guid productTypeId)
        {
            string commandString = String.Format("SELECT UpdatedAt, ProductID, Name FROM {0}", tableName);
            // A table read with AllProductTypes gets a fourth column so each
            // row carries its own ELE_CompanyID as the Id instead of a fixed type id.
            if (productTypeId.Equals(DBProductTypeInfo.AllProductTypes))
            {
                commandString = String.Format("SELECT UpdatedAt, ProductID, Name, ELE_CompanyID FROM {0}", tableName);
            }
            // Note: updated_at is a DateTime, nm is a Guid, name is a string, and ELE_CompanyID is a Guid
            SqlCeCommand cmd = new SqlCeCommand(commandString, conn);

            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    DateTime updatedAt = reader.GetDateTime(0);
                    Guid nm = reader.GetGuid(1);
                    string name = reader.GetString(2);
                    Guid parentId = productTypeId;
                    if (productTypeId.Equals(DBProductTypeInfo.AllProductTypes))
                    {
                        // Column 3 exists only in the longer query selected above, so this read
                        // must stay under the same condition.
                        parentId = reader.GetGuid(3);
                    }
                    Template dataSet = new Template();
                    // The product key goes into ParentId and the type or owner id into Id;
                    // ReadTariffIds and DeleteExistingUserDataSets rely on this assignment.
                    dataSet.SetParentId(nm);
                    dataSet.IsUserDefined = true;
                    dataSet.SetId(parentId);
                    dataSet.Name = name;
                    dataSet.UpdatedAt = updatedAt;
                    // Dictionary.Add throws ArgumentException if the same ProductID appears twice
                    // across the four tables read into UserDataSets.
                    UserDataSets.Add(nm, dataSet);
                }
                reader.Close();
            }
        }

        /// <summary>
        /// Reades the user defined data into Dictionary UserDataSets
        /// </summary>
        /// <param name="conn"></param>
        private void PopAllCompanyDicts(SqlCeConnection conn)
        {
            PopCompanyDict(conn, "PV_Company", DBProductTypeInfo.PvCompanyId);
            PopCompanyDict(conn, "UTL_Company", DBProductTypeInfo.UtilityCompanyId);
            // Tariff rows are tagged with AllTariffsId, which ReadTariffIds and
            // DeleteExistingUserDataSets filter on.
            PopCompanyDict(conn, "ELE_Tariff", DBProductTypeInfo.AllTariffsId);
            // ITM_TypeModule rows are tagged with AllTariffsId, which is the value ReadTariffIds
            // filters on.
            PopCompanyDict(conn, "ITM_TypeModule", DBProductTypeInfo.AllTariffsId);
        }

        /// <summary>
        /// Copies the user defined data read through destCon into the database of sourceCon
        /// </summary>
        /// <param name="sourceCon"></param>
        /// <param name="destCon"></param>
        private void ImportUserDataSets(SqlCeConnection sourceCon, SqlCeConnection destCon)
        {
            // Arguments bind by position, so sourceCon here fills each import method's destCon
            // parameter: rows are read through the user's database and inserted through the
            // downloaded one, matching this method's summary.
            ImportDataFromEntityTable(sourceCon, destCon, "PV_Company");
            ImportDataFromEntityTable(sourceCon, destCon, "PV_Module");
            ImportDataFromEntityTable(sourceCon, destCon, "CMN_PackageContent");
            ImportDataFromEntityTable(sourceCon, destCon, "INV_GridConnected");
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "UTL_Company", "ProductID", null);
            ImportDataFromProductTable(sourceCon, destCon, "ELE_Tariff");
            ImportDataFromProductTable(sourceCon, destCon, "ELE_TariffNumber");
            ImportDataFromProductTable(sourceCon, destCon, "INV_Bidirectional");
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "BAT_Battery", "ProductID", null);
            ImportDataFromProductTable(sourceCon, destCon, "GENE_Generator");
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "STE_SubRegion", "ProductID", null);
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "SHA_Shading", "ProductID", null);
            ImportDataFromProductTable(sourceCon, destCon, "ITM_Type");
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "ITM_TypeModule", "ProductID", null);
            ImportDataFromProductTable(sourceCon, destCon, "ITM_Oehb");
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "ITM_OehbPrice", "ProductID", null);
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "ITM_Combo", "ProductID", null);
            // Called after ELE_TariffNumber has been imported, and reads through destCon, which is
            // the downloaded database here, so it sees the tariff number rows just copied in.
            List<Guid> tariffIds = ReadTariffIds(destCon);
            // A second pass over CMN_PackageContent, limited to the tariff number ids; an empty id
            // list makes the call return without copying anything.
            ImportDataFromEntityTableWithJoin(sourceCon, destCon, "CMN_PackageContent", "ProductID", tariffIds);
        }

        /// <summary>
        /// Deletes the records that belong to the given tariff
        /// </summary>
        /// <param name="destCon"></param>
        /// <param name="tariffId"></param>
        private void DeleteTariffRecords(SqlCeConnection destCon, Guid tariffId)
        {
            string commandString = String.Format("SELECT ProductID FROM ELE_TariffNumber WHERE ELE_TariffID = '{0}'", tariffId);
            SqlCeCommand cmd = new SqlCeCommand();
            cmd.Connection = destCon;
            cmd.CommandText = commandString;
            List<Guid> recordIds = new List<Guid>();
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    recordIds.Add(reader.GetGuid(0));
                }
                reader.Close();
            }

            cmd = new SqlCeCommand();
            cmd.Connection = destCon;
            // Each id is quoted, so a Guid renders as '0f8fad5b-d9cb-469f-a165-70867728950e'
            // inside the IN list.
            string allStringValues = String.Join(", ", recordIds.Select(c => "'" + c.ToString() + "'").ToArray());
            commandString = String.Format("DELETE FROM CMN_PackageContent WHERE ProductID IN ({0})", allStringValues);
            cmd.CommandText = commandString;
            if (recordIds.Count > 0)
            {
                cmd.ExecuteNonQuery();
            }

            cmd = new SqlCeCommand();
            cmd.Connection = destCon;
            // Package contents are deleted first, because their ids are looked up through the
            // ELE_TariffNumber rows removed here.
            cmd.CommandText = String.Format("DELETE FROM ELE_TariffNumber WHERE ELE_TariffID = '{0}'", tariffId);
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Reads the ids of the records that belong to the user defined tariffs
        /// </summary>
        /// <param name="conn"></param>
        /// <returns></returns>
        private List<Guid> ReadTariffIds(SqlCeConnection conn)
        {
            List<string> stringValues = UserDataSets
                .Where(kvp => kvp.Value.GetId() == DBProductTypeInfo.AllTariffsId)
                .Select(kvp => String.Format("'{0}'", kvp.Value.GetParentId().ToString()))
                .ToList();
            // With no matching user entries an empty list is returned and no query runs, which
            // also skips the filtered CMN_PackageContent import.
            if (stringValues.Count == 0)
            {
                return new List<Guid>();
            }
            string allStringValues = String.Join(", ", stringValues.ToArray());
            string commandString = String.Format("SELECT ProductID FROM ELE_TariffNumber WHERE ELE_TariffID IN ({0})", allStringValues);
            SqlCeCommand cmd = new SqlCeCommand();
            cmd.Connection = conn;
            cmd.CommandText = commandString;
            List<Guid> ids = new List<Guid>();
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    ids.Add(reader.GetGuid(0));
                }
                reader.Close();
            }
            return ids;
        }

        /// <summary>
        /// Copies all rows of tableName read through sourceCon into destCon.
        /// </summary>
        /// <param name="destCon"></param>
        /// <param name="sourceCon"></param>
        /// <param name="tableName"></param>
        private void ImportDataFromEntityTable(SqlCeConnection destCon, SqlCeConnection sourceCon, string tableName)
        {
            // This SQL will fetch all rows from the table
            string commandString = String.Format("SELECT * FROM {0}", tableName);
            // The row is inserted through a parameterised INSERT ... SELECT with one parameter per
            // column, for example "INSERT INTO PV_Company([ProductID],[Name]) SELECT @p0,@p1".
            string SqlOpenGoThrough = "INSERT INTO {0}({1}) SELECT {2}";
            // Create a SqlCeCommand
            SqlCeCommand sourceCommand = new SqlCeCommand();
            sourceCommand.Connection = sourceCon;
            sourceCommand.CommandText = commandString;

            // Attach a SqlCeDataReader to the command
            SqlCeDataReader sourceReader = sourceCommand.ExecuteReader();

            // Column names are taken once from the reader's schema and reused for every row, so
            // the target table must have columns of the same names.
            List<string> columnNames = BuildColumnListFromCurrentTable(sourceReader);
            while (sourceReader.Read())
            {
                // Any failure on a row, such as a duplicate key on insert, is
                // swallowed and the loop continues with the next row.
                try
                {
                    object[] values = new object[sourceReader.FieldCount];
                    // Write the values in this row to the Object[]
                    sourceReader.GetValues(values);
                    // Parameter names follow column positions, so a row of three values uses @p0,
                    // @p1 and @p2.
                    string[] parameterNames = values.Select((value, index) => "@p" + index).ToArray();
                    string joinedColumnNames = String.Join(",", columnNames.ToArray());
                    string joinedValues = String.Join(",", parameterNames);

                    // RecordGuid, UpdatedAt and Name are read only when the table has all three
                    // columns, so tables without them are still copied.
                    if (columnNames.Contains("[RecordGuid]") && columnNames.Contains("[UpdatedAt]") && columnNames.Contains("[Name]"))
                    {
                        int i = sourceReader.GetOrdinal("RecordGuid");
                        Guid RecordGuid = sourceReader.GetGuid(i);

                        i = sourceReader.GetOrdinal("UpdatedAt");
                        DateTime UpdatedAt = sourceReader.GetDateTime(i);

                        i = sourceReader.GetOrdinal("Name");
                        string Name = sourceReader.GetString(i);
                    }
                    string detailCommandString = String.Format(SqlOpenGoThrough, tableName, joinedColumnNames, joinedValues);
                    SqlCeCommand insertCommand = new SqlCeCommand(detailCommandString, destCon);
                    for (int k = 0; k < values.Length; k++)
                    {
                        insertCommand.Parameters.AddWithValue(parameterNames[k], values[k]);
                    }
                    insertCommand.ExecuteNonQuery();
                }
                catch (Exception generalEx)
                {
                }
            }
        }

        /// <summary>
        /// Copies the rows of tableName whose fieldToMatch is one of the user defined
        /// data sets (or one of parentIds) from sourceCon into destCon.
        /// </summary>
        /// <param name="destCon"></param>
        /// <param name="sourceCon"></param>
        /// <param name="tableName"></param>
        /// <param name="fieldToMatch"></param>
        /// <param name="parentIds"></param>
        private void ImportDataFromEntityTableWithJoin(SqlCeConnection destCon, SqlCeConnection sourceCon, string tableName, string fieldToMatch = "ProductID", List<Guid> parentIds = null)
        {
            // By default the filter is every key in UserDataSets; a non-null parentIds replaces it
            // completely, even when that list is empty.
            List<Guid> userDataSetIds = (from c in UserDataSets
                                         select c.Key).ToList();
            if (parentIds != null)
            {
                userDataSetIds = parentIds;
            }
            // An empty filter returns at once, because "IN ()" is not valid SQL.
            if (userDataSetIds.Count == 0)
            {
                return;
            }
            List<string> stringValues = (from c in userDataSetIds
                                         select String.Format("'{0}'", c.ToString())).ToList();
            string allStringValues = String.Join(", ", stringValues.ToArray());
            // This SQL will fetch all rows from the table
            string commandString = string.Format("SELECT * FROM {0} WHERE {1} IN ({2})", tableName, fieldToMatch, allStringValues);
            string SqlOpenGoThrough = @"INSERT INTO {0}({1}) SELECT {2}";
            // Create a SqlCeCommand
            SqlCeCommand sourceCommand = new SqlCeCommand();
            sourceCommand.Connection = sourceCon;
            sourceCommand.CommandText = commandString;

            // Attach a SqlCeDataReader to the command
            SqlCeDataReader sourceReader = sourceCommand.ExecuteReader();

            List<string> columnNames = BuildColumnListFromCurrentTable(sourceReader);
            while (sourceReader.Read())
            {
                try
                {
                    object[] values = new object[sourceReader.FieldCount];
                    // Write the values in this row to the Object[]
                    sourceReader.GetValues(values);
                    string[] parameterNames = values.Select((value, index) => "@p" + index).ToArray();
                    string joinedColumnNames = String.Join(",", columnNames.ToArray());
                    string joinedValues = String.Join(",", parameterNames);

                    // The matched column is present in every selected table, since the query
                    // filters on it.
                    int i = sourceReader.GetOrdinal(fieldToMatch);
                    Guid ProductGuid = sourceReader.GetGuid(i);

                    string detailCommandString = String.Format(SqlOpenGoThrough, tableName, joinedColumnNames, joinedValues);
                    SqlCeCommand insertCommand = new SqlCeCommand(detailCommandString, destCon);
                    for (int k = 0; k < values.Length; k++)
                    {
                        insertCommand.Parameters.AddWithValue(parameterNames[k], values[k]);
                    }
                    insertCommand.ExecuteNonQuery();
                }
                catch (Exception generalEx)
                {
                }
            }
        }

        /// <summary>
        /// Copies the rows of tableName that belong to the user defined data sets
        /// from sourceCon into destCon, provided the table read through sourceCon has rows.
        /// </summary>
        /// <param name="destCon"></param>
        /// <param name="sourceCon"></param>
        /// <param name="tableName"></param>
        private void ImportDataFromProductTable(SqlCeConnection destCon, SqlCeConnection sourceCon, string tableName)
        {
            // Without user entries there is nothing to match, and the IN list would be empty.
            if (UserDataSets.Count() == 0)
            {
                return;
            }
            if (!IsTableEmpty(sourceCon, tableName))
            {
                return;
            }
            // Every user key is used regardless of type, so each product table is filtered by the
            // full key set.
            List<string> stringValues = UserDataSets.Select(kv => "'" + kv.Key.ToString() + "'").ToList();
            string allStringValues = String.Join(", ", stringValues.ToArray());
            // This SQL will fetch the matching rows from the table
            string commandString = String.Format("SELECT * FROM {0} WHERE ProductID IN ({1})", tableName, allStringValues);
            string SqlOpenGoThrough = @"INSERT INTO {0}({1}) SELECT {2}";
            // Create a SqlCeCommand
            SqlCeCommand sourceCommand = new SqlCeCommand();
            sourceCommand.Connection = sourceCon;
            sourceCommand.CommandText = commandString;

            // Attach a SqlCeDataReader to the command
            SqlCeDataReader sourceReader = sourceCommand.ExecuteReader();

            List<string> columnNames = BuildColumnListFromCurrentTable(sourceReader);
            while (sourceReader.Read())
            {
                try
                {
                    object[] values = new object[sourceReader.FieldCount];
                    // Write the values in this row to the Object[]
                    sourceReader.GetValues(values);
                    string[] parameterNames = values.Select((value, index) => "@p" + index).ToArray();
                    string joinedColumnNames = String.Join(",", columnNames.ToArray());
                    string joinedValues = String.Join(",", parameterNames);

                    // ProductID must be a uniqueidentifier column; GetGuid throws otherwise and
                    // the row is skipped.
                    int i = sourceReader.GetOrdinal("ProductID");
                    Guid productId = sourceReader.GetGuid(i);

                    string detailCommandString = String.Format(SqlOpenGoThrough, tableName, joinedColumnNames, joinedValues);
                    SqlCeCommand insertCommand = new SqlCeCommand(detailCommandString, destCon);
                    for (int k = 0; k < values.Length; k++)
                    {
                        insertCommand.Parameters.AddWithValue(parameterNames[k], values[k]);
                    }
                    insertCommand.ExecuteNonQuery();
                }
                catch (Exception generalEx)
                {
                }
            }
        }

        private void DeleteProductIDBasedRecordsFromTable(SqlCeConnection destCon, 
            string tableName, string fieldName, Guid productId)
        {
            // The Guid is written quoted into the statement; the number of rows affected is not
            // checked, so deleting nothing is not an error.
            string detailCommandString = String.Format(@"DELETE FROM {0} WHERE {1} = '{2}'", tableName, fieldName, productId);
            using (SqlCeCommand insertCommand = new SqlCeCommand(detailCommandString, destCon))
            {
                int rowsAffected = insertCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Collects every PV_Company row of the downloaded database into NewDataSets, keyed by
        /// ProductID; a ProductID already present from an earlier call makes Add throw.
        /// </summary>
        public void DetectDifferencesUserDataSets(SqlCeConnection sourceCon, SqlCeConnection destCon)
        {
            string commandString = "SELECT UpdatedAt, ProductID, Name FROM PV_Company";

            SqlCeCommand cmd = new SqlCeCommand();
            cmd.CommandText = commandString;
            cmd.Connection = sourceCon;
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    DateTime updatedAt = reader.GetDateTime(0);
                    Guid productId = reader.GetGuid(1);
                    string companyName = reader.GetString(2);
                    Template dataSet = new Template();
                    dataSet.SetParentId(productId);
                    dataSet.Name = companyName;
                    dataSet.UpdatedAt = updatedAt;
                    NewDataSets.Add(productId, dataSet);
                }
            }
        }

        /// <summary>
        /// Removes from the user's database those user entries whose key also appears in the
        /// downloaded PV_Company, so the downloaded rows can take their place.
        /// </summary>
        public void DeleteExistingUserDataSets(SqlCeConnection destCon)
        {
            // remove existing user modules as they are updated now
            foreach (KeyValuePair<Guid, Template> kvp in NewDataSets)
            {
                Template userDataSet;
                // Keys found only in the download are skipped; deletion needs the user's entry to
                // know which tables hold it.
                if (!UserDataSets.TryGetValue(kvp.Value.GetParentId(), out userDataSet))
                {
                    continue;
                }
                // The branches test the stored Id, so one entry can match several branches only if
                // type constants are equal.
                if (userDataSet.GetId().Equals(DBProductTypeInfo.PvModuleId))
                {
                    // CMN_PackageContent rows go first in each branch, before the product row they
                    // refer to.
                    DeleteProductIDBasedRecordsFromTable(destCon, "CMN_PackageContent", "ProductID", kvp.Value.GetParentId());
                    DeleteProductIDBasedRecordsFromTable(destCon, "PV_Module", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.InvGridConId))
                {
                    DeleteProductIDBasedRecordsFromTable(destCon, "CMN_PackageContent", "ProductID", kvp.Value.GetParentId());
                    DeleteProductIDBasedRecordsFromTable(destCon, "INV_GridConnected", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.PvInvBidirectionalId))
                {
                    DeleteProductIDBasedRecordsFromTable(destCon, "CMN_PackageContent", "ProductID", kvp.Value.GetParentId());
                    DeleteProductIDBasedRecordsFromTable(destCon, "INV_Bidirectional", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.PvBatterieId))
                {
                    DeleteProductIDBasedRecordsFromTable(destCon, "CMN_PackageContent", "ProductID", kvp.Value.GetParentId());
                    DeleteProductIDBasedRecordsFromTable(destCon, "BAT_Battery", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.GeneratorId))
                {
                    DeleteProductIDBasedRecordsFromTable(destCon, "CMN_PackageContent", "ProductID", kvp.Value.GetParentId());
                    DeleteProductIDBasedRecordsFromTable(destCon, "GENE_Generator", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.PvCompanyId))
                {
                    DeleteProductIDBasedRecordsFromTable(destCon, "PV_Company", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.UtilityCompanyId))
                {
                    DeleteProductIDBasedRecordsFromTable(destCon, "UTL_Company", "ProductID", kvp.Value.GetParentId());
                }
                if (userDataSet.GetId().Equals(DBProductTypeInfo.AllTariffsId))
                {
                    // Tariff number rows and their package contents are removed before the
                    // ELE_Tariff row itself.
                    DeleteTariffRecords(destCon, kvp.Value.GetParentId());
                    DeleteProductIDBasedRecordsFromTable(destCon, "ELE_Tariff", "ProductID", kvp.Value.GetParentId());
                }
            }
        }

        public void DoUpdate()
        {
            // FileMode.OpenOrCreate means a missing source path is created as an empty file and
            // passes this check.
            if (!FileIsWritable(SourceDBPath))
            {
                return;
            }
            string connectionString = String.Format(AlsavexConnectionStrings.ConnectionStringSqlServerCe(), DestDBPath);
            using (SqlCeConnection destCon = new SqlCeConnection(connectionString))
            {
                destCon.Open();
                // Construct the full connection string
                connectionString = String.Format(AlsavexConnectionStrings.ConnectionStringSqlServerCe(), SourceDBPath);
                using (SqlCeConnection sourceCon = new SqlCeConnection(connectionString))
                {
                    sourceCon.Open();
                    GetVersionFromDbInfo(sourceCon, destCon);
                    // A major version mismatch throws before any row is read or deleted, so
                    // neither database is changed.
                    if (!(DestVersionMajor == SourceVersionMajor))
                    {
                        throw new Exception(string.Format("Source Version {0} and Destination Version {1} are not identical", DestVersionMajor, SourceVersionMajor));
                    }

                    // Fetch user defined data and delete the old data in order to import the new data.
                    PopAllCompanyDicts(destCon);
                    DetectDifferencesUserDataSets(sourceCon, destCon);
                    DeleteExistingUserDataSets(destCon);
                    
                    // Master data is only read and reported when the download is newer than the
                    // user's database.
                    if (SourceCreatedDate > DestCreatedDate)
                    {
                        ReadMasterDataSets(sourceCon);
                    }

                    // Runs after the deletions, so user rows removed above are not carried over.
                    ImportUserDataSets(sourceCon, destCon);

                    sourceCon.Close();
                }
                destCon.Close();
            }

            // Runs after both connections are disposed, so neither file is held open by this class
            // during the copy.
            if (IsDestFileOlder())
            {
                OverwriteDestinationProductsDbWithSource();
            }
        }

        /// <summary>
        /// True when the destination has no Minor column (-1) or a lower minor; equal minors fall
        /// back to the creation dates. Example: dest 3, source 4 gives true; dest 4, source 3 gives
        /// false; both 4 compares UpdatedAt.
        /// </summary>
        private bool IsDestFileOlder()
        {
            if (DestVersionMinor == -1
                || DestVersionMinor < SourceVersionMinor)
            {
                return true;
            }
            else if (DestVersionMinor > SourceVersionMinor)
            {
                return false;
            }
            return SourceCreatedDate > DestCreatedDate;
        }

        /// <summary>
        /// Overwrites the destination file with the source file
        /// </summary>
        private void OverwriteDestinationProductsDbWithSource()
        {
            // A failed copy, for example a locked file, is passed on to the caller, and the
            // destination keeps its old content.
            try
            {
                // Now overwrite the destination file with the source file
                File.Copy(SourceDBPath, DestDBPath, true);
            }
            catch (Exception ex)
            {
                throw;
            }
        }

        /// <summary>
        /// Reads from the table ALSAVEX_DBINFO in the source and the destination database
        /// the major and minor version and the creation date.
        /// </summary>
        /// <param name="sourceConn"></param>
        /// <param name="destConn"></param>
        private void GetVersionFromDbInfo(SqlCeConnection sourceConn, SqlCeConnection destConn)
        {
            // Now build a few commands
            string commandString = "SELECT * FROM ALSAVEX_DBINFO";
            // Each ALSAVEX_DBINFO is expected to hold one row; the first row is used and any others
            // are ignored.
            SqlCeCommand cmd = new SqlCeCommand(commandString, sourceConn);
            cmd.CommandType = CommandType.Text;
            cmd.CommandText = commandString;

            // Get the name of all fields
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                List<string> columnNames = new List<string>();
                for (int k = 0; k < reader.FieldCount; k++)
                {
                    columnNames.Add(reader.GetName(k));
                }

                // We know there is only a single
                // row, so no need to loop over it.
                // We can overwrite the value we stored
                // before.
                reader.Read();
                SourceVersionMajor = reader.GetInt32(reader.GetOrdinal("Major"));
                SourceCreatedDate = reader.GetDateTime(reader.GetOrdinal("UpdatedAt"));

                // Minor is optional; without it the field keeps -1, which IsDestFileOlder treats
                // as older.
                if (columnNames.Contains("Minor"))
                {
                    SourceVersionMinor = reader.GetInt32(reader.GetOrdinal("Minor"));
                }
                reader.Close();
            }

            // Now for the destination DB
            // Build a few commands
            cmd = new SqlCeCommand(commandString, destConn);
            cmd.CommandType = CommandType.Text;
            cmd.CommandText = commandString;

            // Get the name of all fields
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                List<string> columnNames = new List<string>();
                for (int k = 0; k < reader.FieldCount; k++)
                {
                    columnNames.Add(reader.GetName(k));
                }

                // We know there is only a single
                // row, so no need to loop over it.
                // We can overwrite the value we stored
                // before.
                reader.Read();
                DestVersionMajor = reader.GetInt32(reader.GetOrdinal("Major"));
                DestCreatedDate = reader.GetDateTime(reader.GetOrdinal("UpdatedAt"));

                if (columnNames.Contains("Minor"))
                {
                    DestVersionMinor = reader.GetInt32(reader.GetOrdinal("Minor"));
                }
                reader.Close();
            }
        }

        /// <summary>
        /// This method reads the master datasets from the source (new) database that were
        /// updated after the creation date of the destination database and reports each of
        /// them to the update event handler.
        /// </summary>
        /// <param name="conn"></param>
        private void ReadMasterDataSets(SqlCeConnection conn)
        {
            // The date is formatted as "yyyy-MM-dd HH:mm:ss" for the WHERE clause, so fractional
            // seconds are dropped and a row updated at 10:00:00.4 after a creation time of
            // 10:00:00.0 is still selected.
            string destCreatedDate = DestCreatedDate.ToString("yyyy-MM-dd HH:mm:ss");

            // Fetch pv companies
            string commandString = String.Format("SELECT UpdatedAt, ProductID, Name FROM PV_Company WHERE UpdatedAt > '{0}'", destCreatedDate);
            SqlCeCommand cmd = new SqlCeCommand(commandString, conn);
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    Guid productId = reader.GetGuid(1);
                    Template dataSet = new Template();
                    dataSet.SetParentId(productId);
                    dataSet.SetDescription("");
                    dataSet.Name = reader.GetString(2);
                    dataSet.IsUserDefined = false;
                    dataSet.SetId(DBProductTypeInfo.PvCompanyId);
                    // Add throws if a ProductID is already in MasterDataSets from an earlier
                    // table.
                    MasterDataSets.Add(productId, dataSet);
                }
                reader.Close();
            }

            // Fetch modules
            commandString = String.Format("SELECT UpdatedAt, ProductID, Name, ModuleTypeID, CompanyName, PV_CompanyID FROM PV_Module WHERE UpdatedAt > '{0}'", destCreatedDate);
            cmd = new SqlCeCommand(commandString, conn);
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    Guid productId = reader.GetGuid(1);
                    Template odi = new Template();
                    odi.SetParentId(productId);
                    odi.Name = reader.GetString(2);
                    odi.SetId(reader.GetGuid(3));
                    odi.SetDescription(reader.GetString(4));
                    odi.SetSourceId(reader.GetGuid(5));
                    odi.IsUserDefined = false;
                    MasterDataSets.Add(productId, odi);
                }
                reader.Close();
            }

            // Fetch utility companies
            commandString = String.Format("SELECT UpdatedAt, ProductID, Name FROM UTL_Company WHERE UpdatedAt > '{0}'", destCreatedDate);
            cmd = new SqlCeCommand(commandString, conn);
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    Guid productId = reader.GetGuid(1);
                    Template dataSet = new Template();
                    dataSet.SetParentId(productId);
                    dataSet.Name = reader.GetString(2);
                    dataSet.SetDescription("");
                    dataSet.IsUserDefined = false;
                    dataSet.SetId(DBProductTypeInfo.UtilityCompanyId);
                    MasterDataSets.Add(productId, dataSet);
                }
                reader.Close();
            }

            // Fetch Value Sets
            commandString = String.Format(@"SELECT UpdatedAt, ITM_ProductID, Name FROM ITM_TypeModule WHERE UpdatedAt > '{0}'", destCreatedDate);
            cmd = new SqlCeCommand(commandString, conn);
            using (SqlCeDataReader reader = cmd.ExecuteReader())
            {
                while (reader.Read())
                {
                    Guid productId = reader.GetGuid(1);
                    Template dataSet = new Template();
                    dataSet.SetParentId(productId);
                    dataSet.SetDescription("");
                    dataSet.Name = reader.GetString(2);
                    dataSet.IsUserDefined = false;
                    dataSet.SetId(DBProductTypeInfo.AllTariffsId);
                    MasterDataSets.Add(productId, dataSet);
                }
                reader.Close();
            }

            // Report global progress and all user defined data sets 
            if (mAlsavexUpdateEventHandler != null)
            {
                foreach (KeyValuePair<Guid, Template> kvp in MasterDataSets)
                {
                    // Messages are ordered product type name, description, name.
                    List<string> args = new List<string> {
                        DBProductTypeInfo.ProductNameForProductType(kvp.Value.GetId()),
                        kvp.Value.GetDescription(),
                        kvp.Value.Name
                    };
                    AlsavexUpdateEventArgs updateProgress = new AlsavexUpdateEventArgs();
                    updateProgress.CompanyID = kvp.Value.GetSourceId();
                    updateProgress.ProductID = kvp.Value.GetParentId();
                    updateProgress.ProductTypeID = kvp.Value.GetId();
                    updateProgress.Messages = args;
                    mAlsavexUpdateEventHandler(this, updateProgress);
                }
            }
        }

        /// <summary>
        /// Performs a test whether we have write permission on a given directory
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static bool HasWritePermissionOnDir(string path)
        {
            var writeAllow = false;
            var writeDeny = false;
            var accessControlList = Directory.GetAccessControl(path);
            if (accessControlList == null)
                return false;
            // Rules are read with their security identifiers, both explicit and inherited.
            var accessRules = accessControlList.GetAccessRules(true, true, typeof(SecurityIdentifier));
            if (accessRules == null)
                return false;

            var currentUser = WindowsIdentity.GetCurrent();
            foreach (FileSystemAccessRule rule in accessRules)
            {
                // Only rules for the current user or one of its groups count.
                if (!rule.IdentityReference.Equals(currentUser.User)
                    && !currentUser.Groups.Contains(rule.IdentityReference))
                    continue;

                // FileSystemRights.Write combines several flags; a rule counts only when it holds
                // all of them.
                if ((FileSystemRights.Write & rule.FileSystemRights) != FileSystemRights.Write)
                    continue;

                if (rule.AccessControlType == AccessControlType.Allow)
                    writeAllow = true;
                else if (rule.AccessControlType == AccessControlType.Deny)
                    writeDeny = true;
            }

            // A single Deny rule for Write outweighs any number of Allow rules.
            return writeAllow && !writeDeny;
        }

        private bool FileIsWritable(string path)
        {
            try
            {
                // The stream is closed again by the using block; only opening it with read and
                // write access is tested.
                using (FileStream fsw = new FileStream(path, FileMode.OpenOrCreate, FileAccess.ReadWrite))
                {
                    return fsw.CanWrite;
                }
            }
            catch (Exception generalEx)
            {
                return false;
            }
        }
    }
}
