/*
 * Deletes the row of the locations table whose ID matches the Location assigned beforehand.
 * Execute throws when no Location was set and otherwise returns the affected row count.
 */
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class LocationDeleteQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationDeleteQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public Location Location { private get; set; }

        public int Execute()
        {
            if (Location == null)
            {
                throw new System.Exception("Location not set");
            }
            return _db.Delete("locations", "ID",  Location);
        }
    }
}
