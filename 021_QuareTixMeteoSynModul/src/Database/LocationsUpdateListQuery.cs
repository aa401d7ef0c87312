using System;
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSynModul.Database
{
    /// <summary>
    /// Updates a batch of locations by ID inside one transaction.
    /// </summary>
    public class LocationsUpdateListQuery
    {
        private readonly PetaPoco.Database _db;
        public IEnumerable<Location> Locations { get; set; }

        public LocationsUpdateListQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public void Execute()
        {
            try
            {
                using (Transaction transaction = _db.GetTransaction())
                {
                    // A row that fails is logged to the console and skipped, and the remaining
                    // rows are still committed.
                    foreach (Location location in Locations)
                    {
                        try
                        {
                            _db.Update("locations", "ID", location);
                        }
                        catch (Exception e)
                        {

                            Console.WriteLine(e.Message);  
                        }
                    }
                    transaction.Complete();
                    // Cleared after commit, so each batch runs once.
                    Locations = null;
                }
            }
            catch (Exception e)
            {

                Console.WriteLine(e.Message);
            }
        }
    }
}
