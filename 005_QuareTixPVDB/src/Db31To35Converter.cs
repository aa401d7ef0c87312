/*
 * Copies company and product rows from a 3.1 SQL Server Compact database (conn31) into a 3.5 one
 * (conn35). Each source row is read, its integer lookup keys are turned into Guids, and it is
 * written out as a literal INSERT statement. The constructor loads NodeName and ROW_TIMESTAMP of
 * common_Company from both databases, so both connections must be open when it runs. Companies
 * must be converted before products, because inserted rows record their NodeName in kvCompanies
 * and the battery and charge-controller copies only take rows whose fkCompanyID is in that set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Globalization;
using System.Data;
using System.Data.SqlServerCe;
using System.Data.SqlTypes;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB
{
    public class Db31To35Converter
    {
        SqlCeConnection conn31;
        SqlCeConnection conn35;

        public Db31To35Converter(SqlCeConnection connection31, SqlCeConnection connection35, QuareTix.PV.Contracts.AlsavexUpdateEventHandler updateEventHandler)
        {
            this.conn31 = connection31;
            this.conn35 = connection35;

            updateEvent = updateEventHandler;
            // GetBoths fills kvBothST and kvBothHL here, so CanUpdateDb and the existence checks
            // in ConvertProductOrCompany are ready as soon as the object exists.
            GetBoths();
        }

        public void ConvertAll()
        {
            // Companies go first because the filtered copies in ConvertProducts read the
            // kvCompanies keys that ConvertCompanies fills.
            ConvertCompanies();
            ConvertProducts();
        }

        // convert all 3.1 product rows and their sub tables to 3.5
        public void ConvertProducts()
        {
            // PV cells take the compare-and-replace path, and their four sub tables are cleared by
            // fkProductPVCellID before a replaced cell is reinserted.
            ConvertProductOrCompany("Products_PVCell", new string[] { 
                "Products_PVCell_ProductPVLayer",
                "Products_PVCell_ProductPVLayerAttribution",
                "Products_PVCell_SpectralLoss",
                "Products_PVCell_fkProductPVCellProductAvailibilityState"
            });

            // Charge controllers and batteries are plain copies of the rows whose fkCompanyID
            // belongs to a row inserted or replaced in this run.
            ConvertLinkedTableRows("Products_Laderegler");

            ConvertTableRows("Products_Battery");
        }

        private void ConvertTableRows(string tableName)
        {
            // With no such rows the IN list would be empty, which is not valid SQL, so nothing is
            // copied.
            if (kvCompanies.Count() == 0)
            {
                return;
            }

            // Each key becomes a quoted literal and the literals are joined by commas; two keys
            // give two quoted Guid strings separated by one comma.
            string kvFilter = string.Join(",", kvCompanies.Select(kv => "'" + kv.Key.ToString() + "'").ToList<string>().ToArray());
            string queryString = string.Format("select * from {0} where fkCompanyID in ({1})",
                tableName, kvFilter);

            string cmdText = "INSERT INTO {0} ({1}) VALUES ({2})";


            SqlCeCommand cmd = new SqlCeCommand();
            cmd.Connection = conn31;
            cmd.CommandText = queryString;

            SqlCeDataReader rdr = cmd.ExecuteReader();

            List<string> colNames = GetColNames(rdr);

            while (rdr.Read())
            {
                Object[] arr = new object[rdr.FieldCount];
                rdr.GetValues(arr);

                // Runs before the values are formatted, so the integer lookup columns reach the
                // 3.5 table as Guids.
                mangleInts(arr, colNames);

                Object[] arr1 = arr.ToArray();

                // The column list comes from the reader's field order, so it lines up with the
                // values array taken by GetValues.
                string columns = String.Join(",", colNames.ToArray());
                string values = String.Join(",", arr1.Select(v => ConvToStringOrNum(v)).ToArray<string>());

                int ordinal = rdr.GetOrdinal("ID");
                Guid id = rdr.GetGuid(ordinal);

                string insertCommand = string.Format(cmdText, tableName, columns, values);
                SqlCeCommand insertCmd = new SqlCeCommand(insertCommand, conn35);
                // Each row is its own INSERT on conn35 while the conn31 reader stays open; a
                // failing insert throws out of the loop and the rows inserted before it stay.
                insertCmd.ExecuteNonQuery();
            }
            rdr.Close();
        }

        /// <summary>
        /// Same steps as ConvertTableRows, used here for Products_Laderegler.
        /// </summary>
        private void ConvertLinkedTableRows(string tableName)
        {
            if (kvCompanies.Count() == 0)
            {
                return;
            }

            string kvFilter = string.Join(",", kvCompanies.Select(kv => "'" + kv.Key.ToString() + "'").ToList<string>().ToArray());
            string queryString = string.Format("select * from {0} where fkCompanyID in ({1})",
                tableName, kvFilter);

            string cmdText = "INSERT INTO {0} ({1}) VALUES ({2})";


            SqlCeCommand cmd = new SqlCeCommand();
            cmd.Connection = conn31;
            cmd.CommandText = queryString;

            SqlCeDataReader rdr = cmd.ExecuteReader();

            List<string> colNames = GetColNames(rdr);

            while (rdr.Read())
            {
                Object[] arr = new object[rdr.FieldCount];
                rdr.GetValues(arr);

                mangleInts(arr, colNames);

                Object[] arr1 = arr.ToArray();

                string columns = String.Join(",", colNames.ToArray());
                string values = String.Join(",", arr1.Select(v => ConvToStringOrNum(v)).ToArray<string>());

                int ordinal = rdr.GetOrdinal("ID");
                Guid id = rdr.GetGuid(ordinal);

                string insertCommand = string.Format(cmdText, tableName, columns, values);
                SqlCeCommand insertCmd = new SqlCeCommand(insertCommand, conn35);
                insertCmd.ExecuteNonQuery();
            }
            rdr.Close();
        }

        // mangle any ints which will upset conversion
        private void mangleInts(Object[] arr, List<string> colNames)
        {
            // GetColNames brackets every name, so lookups use the bracketed form; a missing column
            // gives -1 and is skipped, and DBNull or non-int values are left as they are.
            int index = -1;
            if ((index = colNames.IndexOf("[fkCellTypID]")) > -1 && arr[index] is int)
            {
                // Integer keys of the older tables become Guid keys here; DBNull and values that
                // are not an int stay as they are.
                arr[index] = PVCellTypNames.GetGuidForCellType((int)arr[index]);
            }
            // The battery columns follow the same rule: only a boxed int is replaced by the Guid
            // its lookup returns.
            if ((index = colNames.IndexOf("[fkBatteryNorms]")) > -1 && arr[index] is int)
            {
                arr[index] = BatteryNormsNames.GetGuidForBatteryNorm((int)arr[index]);
            }
            if ((index = colNames.IndexOf("[fkBatteryTypes]")) > -1 && arr[index] is int)
            {
                arr[index] = BatteryTypesNames.GetGuidForBatteryType((int)arr[index]);
            }
            if ((index = colNames.IndexOf("[fkBatteryConstructions]")) > -1 && arr[index] is int)
            {
                arr[index] = BatteryConstructionsNames.GetGuidForIntId((int)arr[index]);
            }
            if ((index = colNames.IndexOf("[fkProductBatteryFenceConstruction]")) > -1 && arr[index] is int)
            {
                arr[index] = BatteryFenceConstructionsNames.GetGuidForIntId((int)arr[index]);
            }
            if ((index = colNames.IndexOf("[fkProductBatteryApplications]")) > -1 && arr[index] is int)
            {
                arr[index] = BatteryApplicationsNames.GetGuidForIntId((int)arr[index]);
            }
        }


        public void ConvertCompanies()
        {
            ConvertProductOrCompany("common_Company", null);
        }

        public bool CanUpdateDb
        {
            get
            {
                // True when the 3.1 database has at least one common_Company row, as read by the
                // constructor.
                return kvBothHL.Count > 0;
            }
        }


        // convert product or company table values in 3.1 to 3.5. any kvCompanies values store the new node names
        public void ConvertProductOrCompany(string tableName, string[] subTables)
        {
            // Companies already present in 3.5 are never replaced; only product rows go through
            // the timestamp comparison below.
            bool isCompany = tableName.Equals("common_Company");

            string queryString = string.Format("select * from {0}", tableName);
            string cmdText = "INSERT INTO {0} ({1}) VALUES ({2})";
            string deleteCmdText = "delete from {0} where ID = '{1}'";

            SqlCeCommand cmd = new SqlCeCommand();
            cmd.Connection = conn31;
            cmd.CommandText = queryString;

            SqlCeDataReader rdr = cmd.ExecuteReader();

            List<string> colNames = GetColNames(rdr);

            using (cmd)
            using (rdr)
            while (rdr.Read())
            {
                Object[] arr = new object[rdr.FieldCount];
                rdr.GetValues(arr);

                mangleInts(arr, colNames);

                Object[] arr1 = arr.ToArray();

                string columns = String.Join(",", colNames.ToArray());
                // NodeName, not ID, is the key matched against kvBothST and stored in kvCompanies,
                // and the stub delete also uses it as the ID value.
                int ordinal = rdr.GetOrdinal("NodeName");
                Guid id = rdr.GetGuid(ordinal);
                ordinal = rdr.GetOrdinal("ROW_TIMESTAMP");
                DateTime ts = rdr.GetDateTime(ordinal);

                ordinal = rdr.GetOrdinal("LongName");
                // LongName must not be NULL, since GetString throws on DBNull.
                string name = rdr.GetString(ordinal);

                string values = String.Join(",", arr1.Select( v => ConvToStringOrNum(v)).ToArray<string>());

                string insertCommand = string.Format(cmdText, tableName, columns, values);

                using (SqlCeCommand insertCmd = new SqlCeCommand(insertCommand, conn35))

                if (! kvBothST.ContainsKey(id))
                {
                    // A NodeName not found among the 3.5 common_Company rows is inserted as a new
                    // row.
                    insertCmd.ExecuteNonQuery();
                    // Dictionary.Add throws if the same NodeName is inserted twice by this
                    // instance.
                    kvCompanies.Add(id, name);
                    updateEvent(this, new QuareTix.PV.Contracts.AlsavexUpdateEventArgs() { Messages = new List<string> { name } });

                }
                else
                {
                    if (isCompany)
                    {
                       // continue leaves the using block, which disposes the insert command
                       // without running it.
                       continue;
                    }

                    // update, 2 seconds arbitrary
                    if ((kvBothST[id] - ts).TotalSeconds < 2)
                    {
                        // Reached when the 3.5 timestamp is less than 2 seconds after the 3.1 one:
                        // 10:00:01 against 10:00:00 gives 1 and the row is replaced, 10:00:05
                        // gives 5 and the 3.5 row is kept; an older 3.5 timestamp gives a negative
                        // value and is also replaced.
                        if (subTables != null)
                        {
                            subTables.ToList().ForEach(tn => DeleteSubTables(tn, id));
                        }

                        // delete 'stub'
                        using (SqlCeCommand removeCmd = new SqlCeCommand())
                        {
                            removeCmd.Connection = conn35;
                            removeCmd.CommandText = string.Format(deleteCmdText, tableName, id.ToString());
                            removeCmd.ExecuteNonQuery();
                        }


                        // reinsert
                        insertCmd.ExecuteNonQuery();
                        kvCompanies.Add(id, name);
                        updateEvent(this, new QuareTix.PV.Contracts.AlsavexUpdateEventArgs() { Messages = new List<string> { name } });
                    }
                }
            }
        }

        // delete the sub table rows of a product
        private void DeleteSubTables(string tn, Guid id)
        {
            // Every table passed here is matched on fkProductPVCellID, so callers may only pass
            // tables that have that column.
            string cmdText = string.Format("delete from {0} where fkProductPVCellID = '{1}'", tn, id);
            using (SqlCeCommand deleteCmd = new SqlCeCommand(cmdText, conn35))
            deleteCmd.ExecuteNonQuery();
        }

        private List<string> GetColNames(SqlCeDataReader rdr)
        {
            // deal with column names
            List<string> colNames = new List<string>();
            for (int i = 0; i < rdr.FieldCount; i++)
            {
                // Brackets quote each name as an identifier in the INSERT column list, and
                // mangleInts looks columns up by this bracketed form.
                colNames.Add("[" + rdr.GetName(i) + "]");
            }

            return colNames;
        }

        // fetch rows where tables exist in both db and store in memory
        private void GetBoths()
        {
            // The same query runs against both databases; NodeName must read as a Guid and
            // ROW_TIMESTAMP as a datetime, and a repeated NodeName makes Add throw.
            string cmdText = "select NodeName, ROW_TIMESTAMP from common_Company";

            SqlCeCommand getNodeCmd = new SqlCeCommand(cmdText, conn35);
            SqlCeDataReader rdr = getNodeCmd.ExecuteReader();

            try
            {
                while (rdr.Read())
                {
                    // The 3.5 side, which decides between inserting and replacing.
                    kvBothST.Add(rdr.GetGuid(0), rdr.GetDateTime(1));
                }
                rdr.Close();
            }
            finally
            {
                if (rdr != null)
                {
                    rdr.Dispose();
                }
            }

            SqlCeCommand getNodeCmdHL = new SqlCeCommand(cmdText, conn31);
            rdr = getNodeCmdHL.ExecuteReader();

            try
            {
                while (rdr.Read())
                {
                    // The 3.1 side, which only feeds CanUpdateDb.
                    kvBothHL.Add(rdr.GetGuid(0), rdr.GetDateTime(1));
                }

                rdr.Close();
            }

            finally
            {
                if (rdr != null)
                {
                    rdr.Dispose();
                }
            }
        }

        private static string ConvToStringOrNum(object v)
        {
            // Every non-null value becomes a quoted literal in the invariant culture, so 3.5 is
            // written as '3.5', not '3,5'. Embedded quotes are doubled, so it's becomes 'it''s',
            // and DBNull becomes an unquoted NULL.
            return v is DBNull ? "NULL" : "'" + Convert.ToString(v, CultureInfo.InvariantCulture).Replace("'", "''") + "'";
        }

        /// <summary>
        /// Called synchronously for each inserted or replaced row, with that row's LongName as the
        /// only message.
        /// </summary>
        private QuareTix.PV.Contracts.AlsavexUpdateEventHandler updateEvent;
 
        private Dictionary<Guid, DateTime> kvBothST = new Dictionary<Guid, DateTime>();
        private Dictionary<Guid, DateTime> kvBothHL = new Dictionary<Guid, DateTime>();
        /// <summary>
        /// NodeName to LongName of every row inserted or replaced in this run, companies and
        /// products alike; its keys form the fkCompanyID filter.
        /// </summary>
        private Dictionary<Guid, string> kvCompanies = new Dictionary<Guid, string>();
    }
}
