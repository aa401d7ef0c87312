// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
// ADO.NET provider factory; it also hands Entity Framework its provider services.
using System.Data.Common;
using System.Reflection;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeProviderFactory : DbProviderFactory, IServiceProvider
    {
        /// <summary>The invariant names under which SQL Server Compact is known.</summary>
        public static readonly string[] InvariantNames = { "System.Data.SqlServerCe.4.0", "System.Data.SqlServerCe.3.5", "System.Data.SqlServerCe" };

        public static readonly SqlCeProviderFactory Instance = new SqlCeProviderFactory();

        static SqlCeProviderFactory()
        {
            // Entity Framework creates the store connection through this factory before it reads the model.
            EntityFrameworkResources.Install();
        }

        public override DbConnection CreateConnection() => new SqlCeConnection();

        public override DbCommand CreateCommand() => new SqlCeCommand();

        public override DbParameter CreateParameter() => new SqlCeParameter();

        public override DbConnectionStringBuilder CreateConnectionStringBuilder() => new DbConnectionStringBuilder();

        public object GetService(Type serviceType)
        {
            return serviceType == typeof(DbProviderServices) ? SqlCeProviderServices.Instance : null;
        }

        /// <summary>
        /// Registers the factory under <see cref="InvariantNames"/> for this process, for hosts whose configuration
        /// file has no &lt;system.data&gt;&lt;DbProviderFactories&gt; entry (on Windows the SQL Compact setup writes one to
        /// machine.config). Adds the rows to the provider table that DbProviderFactories reads from the configuration.
        /// </summary>
        public static void Register()
        {
            DbProviderFactories.GetFactoryClasses();
            var table = typeof(DbProviderFactories).GetField("_providerTable", BindingFlags.NonPublic | BindingFlags.Static)?.GetValue(null) as DataTable;
            if (table == null)
                throw new PlatformNotSupportedException("DbProviderFactories has no provider table; register the provider in the configuration file.");
            lock (table)
            {
                foreach (var name in InvariantNames)
                {
                    if (table.Rows.Find(name) == null)
                        table.Rows.Add("SQL Server Compact (SQLite)", "SQL Server Compact replacement over Mono.Data.Sqlite", name, typeof(SqlCeProviderFactory).AssemblyQualifiedName);
                }
            }
        }
    }
}
