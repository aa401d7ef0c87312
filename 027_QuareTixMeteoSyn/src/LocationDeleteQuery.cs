/*
 * Deletes the tblLocations row whose ID matches the write-only Location property and returns
 * PetaPoco's count of deleted rows.
 */
using System;
using PetaPoco;


namespace QuareTix.MeteoSyn
{
    class LocationDeleteQuery
    {
        #region Constructor
        public LocationDeleteQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public Location Location { private get; set; }
        #endregion

        #region Query
        public int Execute()
        {
            // Fails fast with a plain Exception, before any database call, when no Location was
            // set.
            if (this.Location == null)
            {
                throw new Exception("Location not set");
            }

            return _db.Delete("tblLocations", "ID", this.Location);
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
