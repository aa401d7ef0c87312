/*
 * Updates the row of the locations table whose ID matches the given Location, writing all its
 * mapped columns; Execute throws when no Location was set.
 */
using System;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class LocationUpateQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationUpateQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public Location Location { private get; set; }

        public void Execute()
        {
            if (Location == null)
            {
                throw new Exception("Location not set");
            }
            _db.Update("locations", "ID", Location);
        }
    }
}
