/*
 * Fetches every location row with the shared AllLocations SQL, and PetaPoco maps each row to a
 * Location.
 */
using System;
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    public class AllLocationsQuery
    {
        #region Constructor
        /// <summary>
        /// The caller supplies the database connection, and each Execute runs one fetch on it.
        /// </summary>
        public AllLocationsQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public String Lang { get; set; }
        #endregion

        #region Query
        internal List<Location> Execute()
        {
            return _db.Fetch<Location>(string.Format(Queries.AllLocations));
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
