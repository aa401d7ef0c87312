/*
 * Reads the start and end values from tblGstart and returns one Bounding per row, with gstart
 * renamed gmin and gend renamed gmax.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    class BoundingsQuery
    {
        #region Constructor
        public BoundingsQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Default Constructor
        public BoundingsQuery()
        { 
        }
        #endregion Default Constructor

        #region Query
        public virtual List<Bounding> Execute()
        {
            string query;

            // The aliases must match the member names of Bounding, because PetaPoco maps result
            // columns to properties by name.
            query = "-- Location.BoundingsQuery.Execute\nSELECT gstart AS gmin ,gend AS gmax FROM tblGstart";
 
            return _db.Fetch<Bounding>(query);
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
