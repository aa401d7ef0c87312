/*
 * Deletes each location in Locations from the Location table by its ID inside one PetaPoco
 * transaction, then clears Locations. If a delete throws, the error propagates and the transaction
 * is never completed.
 */
using System.Collections.Generic;

namespace QuareTix.MeteoSyn.Database {
  public class LocationsDeleteQuery {
    private readonly PetaPoco.Database db;
    private IEnumerable<Location> locations;

    public LocationsDeleteQuery(PetaPoco.Database db) {
      this.db = db;
    }

    public IEnumerable<Location> Locations {
      get {
        return locations;
      }
      set {
        locations = value;
      }
    }

    public void Execute() {
      using (var transaction = db.GetTransaction()) {
        foreach (var loc in Locations) {
          db.Delete("Location", "ID", loc);
        }
        transaction.Complete();
      }

      Locations = null;
    }
  }
}
