// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
// SQLite types values per row; the getters convert them to the types SQL Compact would give.
using System.Collections;
using System.Data.Common;
using System.Globalization;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeDataReader : DbDataReader
    {
        private readonly SqliteCommand _command;
        private readonly SqliteDataReader _inner;
        private readonly Type[] _expectedTypes;

        internal SqlCeDataReader(SqliteCommand command, SqliteDataReader inner, Type[] expectedTypes)
        {
            _command = command;
            _inner = inner;
            _expectedTypes = expectedTypes;
        }

        public override int Depth => 0;

        public override int FieldCount => _inner.FieldCount;

        public override bool HasRows => _inner.HasRows;

        public override bool IsClosed => _inner.IsClosed;

        public override int RecordsAffected => _inner.RecordsAffected;

        public override object this[int ordinal] => GetValue(ordinal);

        public override object this[string name] => GetValue(GetOrdinal(name));

        public override bool Read() => _inner.Read();

        public override bool NextResult() => _inner.NextResult();

        public override void Close()
        {
            if (!_inner.IsClosed)
                _inner.Close();
            _command.Dispose();
        }

        public override DataTable GetSchemaTable() => _inner.GetSchemaTable();

        public override string GetName(int ordinal) => _inner.GetName(ordinal);

        public override int GetOrdinal(string name) => _inner.GetOrdinal(name);

        public override string GetDataTypeName(int ordinal) => _inner.GetDataTypeName(ordinal);

        public override Type GetFieldType(int ordinal)
        {
            return Expected(ordinal) ?? _inner.GetFieldType(ordinal);
        }

        public override bool IsDBNull(int ordinal) => _inner.IsDBNull(ordinal);

        public override object GetValue(int ordinal)
        {
            object value = Raw(ordinal);
            var expected = Expected(ordinal);
            return expected == null || value == DBNull.Value ? value : To(value, expected);
        }

        public override int GetValues(object[] values)
        {
            int n = Math.Min(values.Length, FieldCount);
            for (int i = 0; i < n; i++)
                values[i] = GetValue(i);
            return n;
        }

        /// <summary>
        /// Each typed getter converts the stored value through To, so for example GetString on an
        /// integer column gives its text; SQL Compact does no such conversion and throws
        /// InvalidCastException when the column holds another type.
        /// </summary>
        public override bool GetBoolean(int ordinal) => (bool)To(Raw(ordinal), typeof(bool));

        public override byte GetByte(int ordinal) => (byte)To(Raw(ordinal), typeof(byte));

        public override char GetChar(int ordinal) => (char)To(Raw(ordinal), typeof(char));

        public override DateTime GetDateTime(int ordinal) => (DateTime)To(Raw(ordinal), typeof(DateTime));

        public override decimal GetDecimal(int ordinal) => (decimal)To(Raw(ordinal), typeof(decimal));

        public override double GetDouble(int ordinal) => (double)To(Raw(ordinal), typeof(double));

        public override float GetFloat(int ordinal) => (float)To(Raw(ordinal), typeof(float));

        public override Guid GetGuid(int ordinal) => (Guid)To(Raw(ordinal), typeof(Guid));

        public override short GetInt16(int ordinal) => (short)To(Raw(ordinal), typeof(short));

        public override int GetInt32(int ordinal) => (int)To(Raw(ordinal), typeof(int));

        public override long GetInt64(int ordinal) => (long)To(Raw(ordinal), typeof(long));

        public override string GetString(int ordinal) => (string)To(Raw(ordinal), typeof(string));

        public override long GetBytes(int ordinal, long dataOffset, byte[] buffer, int bufferOffset, int length)
        {
            return _inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length);
        }

        public override long GetChars(int ordinal, long dataOffset, char[] buffer, int bufferOffset, int length)
        {
            string s = GetString(ordinal);
            if (buffer == null)
                return s.Length;
            int n = (int)Math.Max(0, Math.Min(length, s.Length - dataOffset));
            s.CopyTo((int)dataOffset, buffer, bufferOffset, n);
            return n;
        }

        public override IEnumerator GetEnumerator() => new DbEnumerator(this, false);

        private Type Expected(int ordinal)
        {
            return _expectedTypes != null && ordinal < _expectedTypes.Length ? _expectedTypes[ordinal] : null;
        }

        /// <summary>The stored value; where Mono.Data.Sqlite cannot read it as the declared type, the stored text or number.</summary>
        private object Raw(int ordinal)
        {
            try
            {
                return _inner.GetValue(ordinal);
            }
            catch (FormatException)
            {
                return _inner.IsDBNull(ordinal) ? (object)DBNull.Value : Convert.ToString(_inner.GetString(ordinal), CultureInfo.InvariantCulture);
            }
        }

        internal static object To(object value, Type type)
        {
            if (value == null || value == DBNull.Value)
                throw new InvalidCastException("The value is null.");
            if (type.IsInstanceOfType(value))
                return value;
            if (type == typeof(Guid))
                return value is byte[] bytes ? new Guid(bytes) : Guid.Parse(Convert.ToString(value, CultureInfo.InvariantCulture));
            if (type == typeof(DateTime))
                return value is string s ? DateTime.Parse(s, CultureInfo.InvariantCulture) : Convert.ToDateTime(value, CultureInfo.InvariantCulture);
            if (type == typeof(DateTimeOffset))
                return new DateTimeOffset((DateTime)To(value, typeof(DateTime)));
            if (type == typeof(TimeSpan))
                return value is string t ? TimeSpan.Parse(t, CultureInfo.InvariantCulture) : TimeSpan.FromTicks(Convert.ToInt64(value));
            if (type == typeof(bool) && value is string b)
                return b == "1" || b.Equals("true", StringComparison.OrdinalIgnoreCase);
            if (type == typeof(string))
                return value is Guid g ? g.ToString() : value is DateTime d ? d.ToString("yyyy-MM-dd HH:mm:ss.FFFFFFF", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture);
            if (type == typeof(byte[]))
                return value is string str ? Text.Encoding.UTF8.GetBytes(str) : value;
            return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }
    }
}
