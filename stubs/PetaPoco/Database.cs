// Replacement of the PetaPoco micro-ORM: a Database over any ADO.NET provider that runs SQL with @0-style
// arguments and maps result rows onto the properties of plain classes by column name (case-insensitive).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Data;
using System.Data.Common;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Text.RegularExpressions;

namespace PetaPoco
{
    public class Database : IDisposable
    {
        private static readonly Regex ArgumentRegex = new Regex(@"(?<!@)@(\d+)\b", RegexOptions.Compiled);
        private static readonly Regex SelectRegex = new Regex(@"^\s*(--[^\n]*\n\s*)*(SELECT|WITH)\b", RegexOptions.IgnoreCase | RegexOptions.Compiled);

        private readonly string _connectionString;
        private readonly DbProviderFactory _factory;
        private DbConnection _sharedConnection;
        private DbTransaction _transaction;
        private int _transactionDepth;
        private bool _transactionCancelled;

        /// <summary>Opens the connection string of that name from the configuration file; its providerName chooses the provider.</summary>
        public Database(string connectionStringName)
        {
            ConnectionStringSettings settings = ConfigurationManager.ConnectionStrings[connectionStringName];
            if (settings == null)
            {
                throw new InvalidOperationException(string.Format("Can't find a connection string with the name '{0}'", connectionStringName));
            }
            _connectionString = settings.ConnectionString;
            _factory = DbProviderFactories.GetFactory(string.IsNullOrEmpty(settings.ProviderName) ? "System.Data.SqlClient" : settings.ProviderName);
        }

        public Database(string connectionString, DbProviderFactory provider)
        {
            _connectionString = connectionString;
            _factory = provider;
        }

        /// <summary>All rows of the query; an SQL text that does not start with SELECT gets "SELECT * FROM table" of T in front.</summary>
        public List<T> Fetch<T>(string sql, params object[] args)
        {
            var result = new List<T>();
            Run(cmd =>
            {
                using (DbDataReader reader = cmd.ExecuteReader())
                {
                    var map = new RowMapper(typeof(T), reader);
                    while (reader.Read())
                    {
                        result.Add((T)map.Map(reader));
                    }
                }
                return 0;
            }, AutoSelect(typeof(T), sql), args);
            return result;
        }

        /// <summary>The only row, default(T) when there is none; more than one row is an error.</summary>
        public T SingleOrDefault<T>(string sql, params object[] args)
        {
            List<T> rows = Fetch<T>(sql, args);
            if (rows.Count > 1)
            {
                throw new InvalidOperationException("Sequence contains more than one element");
            }
            return rows.FirstOrDefault();
        }

        public T FirstOrDefault<T>(string sql, params object[] args)
        {
            return Fetch<T>(sql, args).FirstOrDefault();
        }

        /// <summary>Inserts the mapped properties of poco into table; true when a row was written (an auto-increment key is read back into poco).</summary>
        public object Insert(string tableName, string primaryKeyName, bool autoIncrement, object poco)
        {
            List<PropertyInfo> columns = Columns(poco.GetType())
                .Where(p => !(autoIncrement && string.Equals(p.Name, primaryKeyName, StringComparison.OrdinalIgnoreCase)))
                .ToList();
            string sql = string.Format("INSERT INTO {0} ({1}) VALUES ({2})", Quote(tableName),
                string.Join(", ", columns.Select(p => Quote(ColumnName(p)))),
                string.Join(", ", columns.Select((p, i) => "@" + i)));
            object[] values = columns.Select(p => p.GetValue(poco, null)).ToArray();
            // PetaPoco gives back the new key from an auto-increment insert and reads it with a
            // statement chosen by database type, but this stub gives back true or false and always
            // asks SELECT last_insert_rowid(), a SQLite function.
            return Run(cmd =>
            {
                int rows = cmd.ExecuteNonQuery();
                if (autoIncrement && rows > 0)
                {
                    PropertyInfo key = Property(poco.GetType(), primaryKeyName);
                    cmd.CommandText = "SELECT last_insert_rowid()";
                    cmd.Parameters.Clear();
                    object id = cmd.ExecuteScalar();
                    if (key != null && id != null)
                    {
                        key.SetValue(poco, ConvertValue(id, key.PropertyType), null);
                    }
                }
                return rows > 0;
            }, sql, values);
        }

        /// <summary>Writes all mapped properties of poco to the row whose primary key equals the poco's; the number of rows changed.</summary>
        public int Update(string tableName, string primaryKeyName, object poco)
        {
            PropertyInfo key = KeyProperty(poco.GetType(), primaryKeyName);
            List<PropertyInfo> columns = Columns(poco.GetType()).Where(p => p != key).ToList();
            string sql = string.Format("UPDATE {0} SET {1} WHERE {2} = @{3}", Quote(tableName),
                string.Join(", ", columns.Select((p, i) => Quote(ColumnName(p)) + " = @" + i)),
                Quote(primaryKeyName), columns.Count);
            var values = columns.Select(p => p.GetValue(poco, null)).ToList();
            values.Add(key.GetValue(poco, null));
            return Run(cmd => cmd.ExecuteNonQuery(), sql, values.ToArray());
        }

        /// <summary>Deletes the row whose primary key equals the poco's; the number of rows deleted.</summary>
        public int Delete(string tableName, string primaryKeyName, object poco)
        {
            PropertyInfo key = KeyProperty(poco.GetType(), primaryKeyName);
            string sql = string.Format("DELETE FROM {0} WHERE {1} = @0", Quote(tableName), Quote(primaryKeyName));
            return Run(cmd => cmd.ExecuteNonQuery(), sql, key.GetValue(poco, null));
        }

        /// <summary>Starts (or joins) a transaction; it is rolled back on Dispose unless Complete was called.</summary>
        public Transaction GetTransaction()
        {
            return new Transaction(this);
        }

        internal void BeginTransaction()
        {
            if (_transactionDepth++ == 0)
            {
                _sharedConnection = OpenConnection();
                _transaction = _sharedConnection.BeginTransaction();
                _transactionCancelled = false;
            }
        }

        internal void EndTransaction(bool completed)
        {
            if (!completed)
            {
                _transactionCancelled = true;
            }
            if (--_transactionDepth > 0)
            {
                return;
            }
            try
            {
                if (_transactionCancelled)
                {
                    _transaction.Rollback();
                }
                else
                {
                    _transaction.Commit();
                }
            }
            finally
            {
                _transaction.Dispose();
                _transaction = null;
                _sharedConnection.Dispose();
                _sharedConnection = null;
            }
        }

        public void Dispose()
        {
            if (_sharedConnection != null)
            {
                _sharedConnection.Dispose();
                _sharedConnection = null;
            }
        }

        private DbConnection OpenConnection()
        {
            DbConnection connection = _factory.CreateConnection();
            connection.ConnectionString = _connectionString;
            connection.Open();
            return connection;
        }

        private TResult Run<TResult>(Func<DbCommand, TResult> action, string sql, params object[] args)
        {
            DbConnection connection = _sharedConnection ?? OpenConnection();
            try
            {
                using (DbCommand cmd = connection.CreateCommand())
                {
                    cmd.Transaction = _transaction;
                    // Only numbered @0-style arguments become parameters here, whereas PetaPoco
                    // also takes named arguments from the properties of an object and expands a
                    // list argument into one parameter per item. This stub passes such a list on
                    // as one parameter value.
                    cmd.CommandText = ArgumentRegex.Replace(sql, "@p$1");
                    args = args ?? new object[0];
                    for (int i = 0; i < args.Length; i++)
                    {
                        DbParameter p = cmd.CreateParameter();
                        p.ParameterName = "@p" + i;
                        p.Value = ToDb(args[i]);
                        cmd.Parameters.Add(p);
                    }
                    return action(cmd);
                }
            }
            finally
            {
                if (connection != _sharedConnection)
                {
                    connection.Dispose();
                }
            }
        }

        private static object ToDb(object value)
        {
            if (value == null)
            {
                return DBNull.Value;
            }
            if (value.GetType().IsEnum)
            {
                return Convert.ToInt32(value, CultureInfo.InvariantCulture);
            }
            return value;
        }

        /// <summary>
        /// PetaPoco lists the mapped columns and, when the text begins with FROM, adds only the
        /// SELECT part. This stub always puts SELECT * FROM the table of T in front of any text
        /// that does not start with SELECT or WITH.
        /// </summary>
        private static string AutoSelect(Type type, string sql)
        {
            if (SelectRegex.IsMatch(sql) || IsScalar(type))
            {
                return sql;
            }
            string rest = sql.TrimStart();
            return string.Format("SELECT * FROM {0} {1}", Quote(TableName(type)), rest);
        }

        private static string TableName(Type type)
        {
            Attribute attr = type.GetCustomAttributes(true).OfType<Attribute>().FirstOrDefault(a => a.GetType().Name == "TableNameAttribute");
            PropertyInfo value = attr == null ? null : attr.GetType().GetProperty("Value");
            return value != null ? (string)value.GetValue(attr, null) : type.Name;
        }

        /// <summary>
        /// Names always get square brackets here, whereas PetaPoco quotes them by database type,
        /// for example with back-ticks for MySQL.
        /// </summary>
        private static string Quote(string name)
        {
            return name.StartsWith("[", StringComparison.Ordinal) ? name : "[" + name + "]";
        }

        internal static bool IsScalar(Type type)
        {
            Type t = Nullable.GetUnderlyingType(type) ?? type;
            return t.IsPrimitive || t.IsEnum || t == typeof(string) || t == typeof(decimal) || t == typeof(DateTime) || t == typeof(Guid);
        }

        /// <summary>Public read-write properties that are not marked Ignore or ResultColumn.</summary>
        private static IEnumerable<PropertyInfo> Columns(Type type)
        {
            return type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .Where(p => p.CanRead && p.CanWrite && p.GetIndexParameters().Length == 0)
                .Where(p => !HasAttribute(p, "IgnoreAttribute") && !HasAttribute(p, "ResultColumnAttribute"));
        }

        internal static bool HasAttribute(PropertyInfo p, string name)
        {
            return p.GetCustomAttributes(true).Any(a => a.GetType().Name == name);
        }

        internal static string ColumnName(PropertyInfo p)
        {
            object attr = p.GetCustomAttributes(true).FirstOrDefault(a => a.GetType().Name == "ColumnAttribute" || a.GetType().Name == "ResultColumnAttribute");
            PropertyInfo name = attr == null ? null : attr.GetType().GetProperty("Name");
            string value = name == null ? null : (string)name.GetValue(attr, null);
            return string.IsNullOrEmpty(value) ? p.Name : value;
        }

        private static PropertyInfo Property(Type type, string name)
        {
            return type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                .FirstOrDefault(p => string.Equals(ColumnName(p), name, StringComparison.OrdinalIgnoreCase));
        }

        private static PropertyInfo KeyProperty(Type type, string name)
        {
            PropertyInfo key = Property(type, name);
            if (key == null)
            {
                throw new InvalidOperationException(string.Format("{0} has no primary key property {1}", type.Name, name));
            }
            return key;
        }

        /// <summary>Converts a value read from the database to the property type (GUIDs stored as text, booleans and integers as numbers).</summary>
        internal static object ConvertValue(object value, Type type)
        {
            if (value == null || value is DBNull)
            {
                return type.IsValueType && Nullable.GetUnderlyingType(type) == null ? Activator.CreateInstance(type) : null;
            }
            Type t = Nullable.GetUnderlyingType(type) ?? type;
            if (t.IsInstanceOfType(value))
            {
                return value;
            }
            if (t == typeof(Guid))
            {
                return value is byte[] bytes ? new Guid(bytes) : Guid.Parse(Convert.ToString(value, CultureInfo.InvariantCulture));
            }
            if (t.IsEnum)
            {
                return value is string s ? Enum.Parse(t, s, true) : Enum.ToObject(t, Convert.ToInt64(value, CultureInfo.InvariantCulture));
            }
            if (t == typeof(DateTime) && value is string text)
            {
                return DateTime.Parse(text, CultureInfo.InvariantCulture);
            }
            if (t == typeof(bool) && value is string flag)
            {
                return flag == "1" || string.Equals(flag, "true", StringComparison.OrdinalIgnoreCase);
            }
            return Convert.ChangeType(value, t, CultureInfo.InvariantCulture);
        }

        /// <summary>Maps the columns of a reader onto a new T for each row; a scalar T takes the first column.</summary>
        private sealed class RowMapper
        {
            private readonly Type _type;
            private readonly PropertyInfo[] _targets;

            public RowMapper(Type type, IDataRecord reader)
            {
                _type = type;
                if (IsScalar(type))
                {
                    return;
                }
                List<PropertyInfo> properties = type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                    .Where(p => p.CanWrite && !HasAttribute(p, "IgnoreAttribute")).ToList();
                _targets = new PropertyInfo[reader.FieldCount];
                for (int i = 0; i < reader.FieldCount; i++)
                {
                    string column = reader.GetName(i);
                    _targets[i] = properties.FirstOrDefault(p => string.Equals(ColumnName(p), column, StringComparison.OrdinalIgnoreCase));
                }
            }

            public object Map(IDataRecord reader)
            {
                if (_targets == null)
                {
                    return ConvertValue(reader.GetValue(0), _type);
                }
                object poco = Activator.CreateInstance(_type);
                for (int i = 0; i < _targets.Length; i++)
                {
                    if (_targets[i] != null)
                    {
                        _targets[i].SetValue(poco, ConvertValue(reader.GetValue(i), _targets[i].PropertyType), null);
                    }
                }
                return poco;
            }
        }
    }
}
