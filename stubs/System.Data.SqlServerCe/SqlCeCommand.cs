// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
// The command text is translated from the SQL Compact dialect to SQLite when it runs.
using System.Collections.Generic;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeCommand : DbCommand, ICloneable
    {
        private readonly SqlCeParameterCollection _parameters = new SqlCeParameterCollection();

        public SqlCeCommand()
        {
        }

        public SqlCeCommand(string commandText) : this()
        {
            CommandText = commandText;
        }

        public SqlCeCommand(string commandText, SqlCeConnection connection) : this(commandText)
        {
            Connection = connection;
        }

        public SqlCeCommand(string commandText, SqlCeConnection connection, SqlCeTransaction transaction) : this(commandText, connection)
        {
            Transaction = transaction;
        }

        public override string CommandText { get; set; }

        public override int CommandTimeout { get; set; } = 30;

        public override CommandType CommandType { get; set; } = CommandType.Text;

        public override bool DesignTimeVisible { get; set; }

        public override UpdateRowSource UpdatedRowSource { get; set; } = UpdateRowSource.Both;

        public new SqlCeConnection Connection { get; set; }

        public new SqlCeTransaction Transaction { get; set; }

        public new SqlCeParameterCollection Parameters => _parameters;

        /// <summary>CLR types the columns of the result must have (set for Entity Framework commands).</summary>
        internal Type[] ExpectedTypes { get; set; }

        /// <summary>Schema names to drop from qualified table names (Entity Framework's store schemas).</summary>
        internal ICollection<string> Schemas { get; set; }

        protected override DbConnection DbConnection
        {
            get => Connection;
            set => Connection = (SqlCeConnection)value;
        }

        protected override DbTransaction DbTransaction
        {
            get => Transaction;
            set => Transaction = (SqlCeTransaction)value;
        }

        protected override DbParameterCollection DbParameterCollection => _parameters;

        public new SqlCeParameter CreateParameter()
        {
            return new SqlCeParameter();
        }

        protected override DbParameter CreateDbParameter()
        {
            return CreateParameter();
        }

        public override void Cancel()
        {
        }

        /// <summary>
        /// This body is empty, so the stub prepares nothing; the SqlCeCommand of SQL Server Compact
        /// creates a prepared version of the command on the data source.
        /// </summary>
        public override void Prepare()
        {
        }

        public override int ExecuteNonQuery()
        {
            using (var command = CreateSqliteCommand())
                return command == null ? 0 : command.ExecuteNonQuery();
        }

        public override object ExecuteScalar()
        {
            using (var reader = ExecuteReader())
                return reader.Read() ? reader.GetValue(0) : null;
        }

        public new SqlCeDataReader ExecuteReader()
        {
            return ExecuteReader(CommandBehavior.Default);
        }

        public new SqlCeDataReader ExecuteReader(CommandBehavior behavior)
        {
            var command = CreateSqliteCommand() ?? new SqliteCommand("SELECT 0 WHERE 0", Connection.Inner);
            return new SqlCeDataReader(command, command.ExecuteReader(behavior), ExpectedTypes);
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            return ExecuteReader(behavior);
        }

        public object Clone()
        {
            var clone = new SqlCeCommand(CommandText, Connection, Transaction)
            {
                CommandTimeout = CommandTimeout,
                CommandType = CommandType,
                UpdatedRowSource = UpdatedRowSource,
                ExpectedTypes = ExpectedTypes,
                Schemas = Schemas,
            };
            foreach (SqlCeParameter p in _parameters)
                clone.Parameters.Add(p.Clone());
            return clone;
        }

        /// <summary>The SQLite command for this one, or null when the translated text has nothing to run.</summary>
        private SqliteCommand CreateSqliteCommand()
        {
            if (Connection == null)
                throw new InvalidOperationException("The command has no connection.");
            if (Connection.State != ConnectionState.Open)
                throw new InvalidOperationException("The connection is not open.");
            if (CommandType == CommandType.StoredProcedure)
                throw new NotSupportedException("SQL Server Compact has no stored procedures.");
            var arguments = new List<KeyValuePair<string, object>>();
            string procedure = CommandType == CommandType.Text ? SqlCeSqlTranslator.ParseExec(CommandText, arguments) : null;
            string sql = procedure != null ? ProcedureText(procedure, arguments)
                : CommandType == CommandType.TableDirect ? "SELECT * FROM [" + CommandText + "]" : SqlCeSqlTranslator.Translate(CommandText, Schemas);
            if (string.IsNullOrWhiteSpace(sql))
                return null;
            var command = new SqliteCommand(sql, Connection.Inner) { CommandTimeout = CommandTimeout };
            var transaction = Transaction ?? Connection.Transaction;
            if (transaction != null && transaction.Inner.Connection != null)
                command.Transaction = transaction.Inner;
            foreach (SqlCeParameter p in _parameters)
                command.Parameters.Add(p.ToSqlite());
            foreach (var argument in arguments)
                command.Parameters.Add(new SqliteParameter(argument.Key, argument.Value));
            return command;
        }

        /// <summary>
        /// "EXEC [name] ...": the text of the procedure, kept in the database's [StoredProcedure] table (its name, its
        /// parameter names in call order, its SELECT as Mono.Data.Sqlite runs it). Positional arguments take those names;
        /// ones past the list are dropped.
        /// </summary>
        private string ProcedureText(string name, List<KeyValuePair<string, object>> arguments)
        {
            using (var lookup = new SqliteCommand("SELECT [Parameters], [Body] FROM [StoredProcedure] WHERE [Name] = @name", Connection.Inner))
            {
                lookup.Parameters.Add(new SqliteParameter("@name", name));
                using (var reader = lookup.ExecuteReader())
                {
                    if (!reader.Read())
                        throw new SqliteException("The stored procedure '" + name + "' does not exist.");
                    string[] names = reader.IsDBNull(0) ? new string[0] : reader.GetString(0).Split(',');
                    for (int i = 0; i < arguments.Count && arguments[i].Key == null; i++)
                        arguments[i] = new KeyValuePair<string, object>(i < names.Length ? names[i].Trim() : null, arguments[i].Value);
                    arguments.RemoveAll(a => a.Key == null);
                    return reader.GetString(1);
                }
            }
        }
    }
}
