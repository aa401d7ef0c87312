/*
 * Loads every row of the Locations table as Location objects through the PetaPoco database passed
 * to the constructor, with no filter or ordering.
 */
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class AllLocationsQuery
    {
        private readonly PetaPoco.Database _db;

        public AllLocationsQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public string Lang { get; set; }

        public List<Location> Execute()
        {
            var sql = string.Format("SELECT * FROM Locations");
            return _db.Fetch<Location>(sql);
        }
    }
}
