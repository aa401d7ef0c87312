// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite: the .sdf file is an SQLite file.
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeConnection : DbConnection
    {
        private readonly SqliteConnection _inner = new SqliteConnection();
        private string _connectionString;

        static SqlCeConnection()
        {
            EntityFrameworkResources.Install();
        }

        public SqlCeConnection()
        {
        }

        public SqlCeConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        internal SqliteConnection Inner => _inner;

        internal SqlCeTransaction Transaction { get; set; }

        public override string ConnectionString
        {
            get => _connectionString;
            set
            {
                _connectionString = value;
                _inner.ConnectionString = ToSqlite(value);
            }
        }

        public override string Database => string.Empty;

        public override string DataSource => _inner.DataSource;

        /// <summary>
        /// This is a fixed string; the SqlCeConnection of SQL Server Compact reports the version of
        /// the engine it runs on.
        /// </summary>
        public override string ServerVersion => "4.0.8876.1";

        public override ConnectionState State => _inner.State;

        protected override DbProviderFactory DbProviderFactory => SqlCeProviderFactory.Instance;

        public override void Open()
        {
            _inner.Open();
        }

        public override void Close()
        {
            Transaction = null;
            _inner.Close();
        }

        public override void ChangeDatabase(string databaseName)
        {
            throw new NotSupportedException("SQL Server Compact has one database per file.");
        }

        public new SqlCeTransaction BeginTransaction()
        {
            return (SqlCeTransaction)BeginDbTransaction(IsolationLevel.Unspecified);
        }

        public new SqlCeTransaction BeginTransaction(IsolationLevel isolationLevel)
        {
            return (SqlCeTransaction)BeginDbTransaction(isolationLevel);
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            // SQLite knows only deferred (ReadCommitted) and immediate (Serializable) transactions.
            var level = isolationLevel == IsolationLevel.Serializable ? IsolationLevel.Serializable : IsolationLevel.ReadCommitted;
            Transaction = new SqlCeTransaction(this, _inner.BeginTransaction(level), isolationLevel);
            return Transaction;
        }

        public new SqlCeCommand CreateCommand()
        {
            return new SqlCeCommand { Connection = this };
        }

        protected override DbCommand CreateDbCommand()
        {
            return CreateCommand();
        }

        public override DataTable GetSchema()
        {
            return _inner.GetSchema();
        }

        public override DataTable GetSchema(string collectionName)
        {
            return _inner.GetSchema(collectionName);
        }

        public override DataTable GetSchema(string collectionName, string[] restrictionValues)
        {
            return _inner.GetSchema(collectionName, restrictionValues);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
                _inner.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Maps an SQL Compact connection string to SQLite: Data Source stays (quotes are dropped, Windows
        /// separators become '/' on Unix, Mono.Data.Sqlite expands |DataDirectory|), the password and the engine options are dropped (Debian's SQLite has no encryption),
        /// "Mode=Read Only" becomes Read Only. GUIDs are kept as text, so that SQL comparing them with
        /// '{guid}' literals works; a missing file is an error, as with SQL Compact.
        /// </summary>
        internal static string ToSqlite(string connectionString)
        {
            if (string.IsNullOrEmpty(connectionString))
                return connectionString;
            var source = new DbConnectionStringBuilder { ConnectionString = connectionString };
            var target = new DbConnectionStringBuilder();
            foreach (string key in source.Keys)
            {
                string value = Convert.ToString(source[key]);
                switch (key.Replace(" ", string.Empty).ToLowerInvariant())
                {
                    case "datasource":
                        value = value.Trim('\'', '"');
                        target["Data Source"] = IO.Path.DirectorySeparatorChar == '/' ? value.Replace('\\', '/') : value;
                        break;
                    case "mode":
                        if (value.Replace(" ", string.Empty).Equals("readonly", StringComparison.OrdinalIgnoreCase))
                            target["Read Only"] = "True";
                        break;
                }
            }
            target["Version"] = "3";
            target["BinaryGUID"] = "False";
            target["FailIfMissing"] = "True";
            return target.ConnectionString;
        }
    }
}
