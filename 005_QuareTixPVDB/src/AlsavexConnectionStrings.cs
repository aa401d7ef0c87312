namespace QuareTix.PV.DB
{
    public class AlsavexConnectionStrings
    {
        /// <summary>
        /// Store connection string of a SQL Server Compact file, for String.Format with the file path
        /// (SqlCeUpdater, ConsumptionDbUpdater).
        /// </summary>
        public static string ConnectionStringSqlServerCe()
        {
            // Store connection string of a SQL Compact file; the callers put the file path in {0}.
            return "Data Source='{0}'";
        }


        /// <summary>
        /// Password for the compressed archive that holds the database.
        /// </summary>
        public static string ZipPw()
        {
            string pw = "rcnhetzOBQyM132W48iP";
            return pw;
        }
    }
}
