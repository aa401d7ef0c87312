/*
 * Inserts a batch of Location objects into the locations table in one transaction, first filling
 * defaults into each object in place: a new Guid for an empty ID, empty strings for missing WmoId
 * and State, and "xxx" for a missing Country. Unlike LocationInsertQuery, PCode, DSource and
 * FileName are left as given, and the ID is supplied by the code rather than generated by the
 * database.
 */
using System;
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul.Database
{
    public class LocationsInsertListQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationsInsertListQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public IEnumerable<Location> Locations { get; set; }

        public void Execute()
        {
            try
            {
                using (Transaction transaction = _db.GetTransaction())
                {
                    foreach (Location location in Locations)
                    {
                        if (location.ID == Guid.Empty)
                        {
                            location.ID = Guid.NewGuid();
                        }
                        if (string.IsNullOrEmpty(location.WmoId))
                        {
                            location.WmoId = string.Empty;
                        }
                        if (string.IsNullOrEmpty(location.State))
                        {
                            location.State = string.Empty;
                        }
                        if (string.IsNullOrEmpty(location.Country))
                        {
                            location.Country = "xxx";
                        }
                        try
                        {
                            // A failing row is only printed, so the loop goes on with the next
                            // location and the transaction is still completed.
                            _db.Insert("locations", "ID", false, location);
                        }
                        catch (Exception e)
                        {

                            Console.WriteLine(e.Message);
                        }
                    }
                    transaction.Complete();
                    Locations = null;
                }
            }
            catch (Exception e)
            {

                // Errors outside a single insert, such as a null Locations or a failure to open or
                // complete the transaction, are printed and rethrown.
                Console.WriteLine(e.Message);
                throw;
            }
        }
    }
}
