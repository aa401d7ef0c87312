/*
 * Deletes a set of Location rows from the locations table by their id column inside one PetaPoco
 * transaction, then clears Locations.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul.Database
{
    public class LocationsDeleteQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationsDeleteQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public IEnumerable<Location> Locations { get; set; }

        public void Execute()
        {
            using (Transaction transaction = _db.GetTransaction())
            {
                foreach (Location location in Locations)
                {
                    _db.Delete("locations", "id", location);
                }
                // Without Complete, disposing the transaction rolls it back, so an exception on
                // any row undoes the earlier deletes.
                transaction.Complete();
            }
            // Locations must be set again before the next Execute, since a foreach over null
            // throws.
            Locations = null;
        }
    }
}
