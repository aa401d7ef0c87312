namespace QuareTix.PV.DB
{
    public class AlsavexConnectionStrings
    {
        /// <summary>
        /// Entity Framework connection string. The metadata part names the conceptual, storage and
        /// mapping resources embedded in the assembly, and the provider is SQL Server Compact 4.0.
        /// </summary>
        public static string ConnectionStringSqlServerCe()
        {
            // The data source is a relative file name, so which file opens depends on how the
            // provider resolves the path at run time.
            string cs = "metadata=res://*/PvsolDb20_ModelSqlServerCe.csdl|res://*/pvsolDb20_ModelSqlServerCe.ssdl|res://*/pvsolDb20_ModelSqlServerCe.msl;provider=System.Data.SqlServerCe.4.0;provider connection string=&quot;Data Source='PvsolDb20.sdf'&quot;";
            return cs;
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
