/*
 * Fetches the rows selected by the shared DbVersion SQL as one DbVersion object per row; when no
 * rows match, the list is empty.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    class DbVersionQuery
    {
        #region Constructor
        public DbVersionQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Query
        internal List<DbVersion> Execute()
        {
            return _db.Fetch<DbVersion>(string.Format(Queries.DbVersion));
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
