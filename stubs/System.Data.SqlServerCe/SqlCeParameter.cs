// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
    public sealed class SqlCeParameter : DbParameter, ICloneable
    {
        private string _name = string.Empty;

        public SqlCeParameter()
        {
        }

        public SqlCeParameter(string name, object value)
        {
            ParameterName = name;
            Value = value;
        }

        public SqlCeParameter(string name, SqlDbType dataType)
        {
            ParameterName = name;
            SqlDbType = dataType;
        }

        /// <summary>
        /// DbType and SqlDbType are stored apart, so setting one leaves the other as it was,
        /// whereas SQL Compact keeps the two in step.
        /// </summary>
        public override DbType DbType { get; set; } = DbType.Object;

        /// <summary>Kept for callers such as NHibernate's SqlServerCeDriver; SQLite types values by themselves.</summary>
        public SqlDbType SqlDbType { get; set; } = SqlDbType.NVarChar;

        public override ParameterDirection Direction { get; set; } = ParameterDirection.Input;

        public override bool IsNullable { get; set; }

        public override string ParameterName
        {
            get => _name;
            set => _name = value ?? string.Empty;
        }

        public override int Size { get; set; }

        public new byte Precision { get; set; }

        public new byte Scale { get; set; }

        public override string SourceColumn { get; set; } = string.Empty;

        public override bool SourceColumnNullMapping { get; set; }

        public override DataRowVersion SourceVersion { get; set; } = DataRowVersion.Current;

        public override object Value { get; set; }

        public override void ResetDbType()
        {
            DbType = DbType.Object;
        }

        public SqlCeParameter Clone()
        {
            return (SqlCeParameter)MemberwiseClone();
        }

        object ICloneable.Clone()
        {
            return Clone();
        }

        /// <summary>
        /// The SQLite parameter: named with '@' (SQL Compact's prefix), GUIDs as text (compared with '{guid}'
        /// literals in the callers' SQL), decimals as doubles.
        /// </summary>
        internal SqliteParameter ToSqlite()
        {
            string name = _name.Length > 0 && (_name[0] == '@' || _name[0] == ':' || _name[0] == '$') ? _name : "@" + _name;
            object value = Value ?? DBNull.Value;
            if (value is Guid guid)
                value = guid.ToString();
            else if (value is decimal d)
                value = (double)d;
            else if (value is string s && DbType == DbType.Guid && Guid.TryParse(s, out guid))
                value = guid.ToString();
            var p = new SqliteParameter(name, value) { Direction = Direction };
            if (value is DateTime)
                p.DbType = DbType.DateTime;
            return p;
        }
    }
}
