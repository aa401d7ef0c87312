/*
 * Loads the Locations row whose id equals ID, passing ID to the query in its string form. Execute
 * returns null when no row matches.
 */
using System;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class LocationGetQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationGetQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public Guid ID { get; set; }

        public virtual Location Execute()
        {
            return _db.SingleOrDefault<Location>("select * from Locations where id =@0", ID.ToString());
        }
    }
}
