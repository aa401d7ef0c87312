/*
 * Inserts one Location into the locations table with its ID supplied by the code rather than the
 * database. Before inserting it replaces null text fields with empty strings and an empty ID with
 * a new Guid, writing these defaults into the caller's object; empty strings are kept as they are.
 * The property can only be set from outside.
 */
using System;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class LocationInsertQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationInsertQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public Location Location { private get;  set; }

        public bool Execute()
        {
            // Execute without a Location throws instead of inserting.
            if (Location == null)
            {
                throw new Exception("Location not set");
            }
            if (Location.ID == Guid.Empty)
            {
                Location.ID = Guid.NewGuid();
            }
            if (Location.WmoId == null)
            {
                Location.WmoId = string.Empty;
            }
            if (Location.PCode == null)
            {
                Location.PCode = string.Empty;
            }
            if (Location.State == null)
            {
                Location.State = string.Empty;
            }
            if (Location.DSource == null)
            {
                Location.DSource = string.Empty;
            }
            if (Location.Country == null)
            {
                Location.Country = string.Empty;
            }
            if (Location.FileName == null)
            {
                Location.FileName = string.Empty;
            }
            // Insert returns the key value, or null when it returns no key.
            return _db.Insert("locations", "ID", false, Location) != null;
        }
    }
}
