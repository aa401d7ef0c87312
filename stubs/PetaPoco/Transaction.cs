// Replacement of the PetaPoco micro-ORM: a transaction scope on a Database, committed by Complete, else rolled back on Dispose.
using System;

namespace PetaPoco
{
    public class Transaction : IDisposable
    {
        private Database _db;
        private bool _completed;

        public Transaction(Database db)
        {
            _db = db;
            _db.BeginTransaction();
        }

        public void Complete()
        {
            _completed = true;
        }

        public void Dispose()
        {
            if (_db != null)
            {
                _db.EndTransaction(_completed);
                _db = null;
            }
        }
    }

    /// <summary>Table description that a mapper fills.</summary>
    public class TableInfo
    {
        public string TableName { get; set; }

        public string PrimaryKey { get; set; }

        public bool AutoIncrement { get; set; }

        public string SequenceName { get; set; }
    }
}
