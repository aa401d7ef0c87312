/*
 * Inserts a batch of locations into the Location table within one transaction. Before each insert
 * it gives the location a new ID when it has none and fills empty WmoId, State and Country with
 * defaults. A row whose insert throws is logged to the console and skipped; only errors outside
 * the per-row insert are logged and rethrown.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.MeteoSyn.Database {
  public class LocationsInsertListQuery {
    private readonly PetaPoco.Database db;
    private IEnumerable<Location> locations;

    public LocationsInsertListQuery(PetaPoco.Database db) {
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
      try {
        using (var transaction = db.GetTransaction()) {
          foreach (var loc in Locations) {
            if (loc.ID == Guid.Empty) {
              loc.ID = Guid.NewGuid();
            }

            if (string.IsNullOrEmpty(loc.WmoId)) {
              loc.WmoId = string.Empty;
            }

            if (string.IsNullOrEmpty(loc.State)) {
              loc.State = string.Empty;
            }

            if (string.IsNullOrEmpty(loc.Country)) {
              loc.Country = "Error";
            }

            try {
              db.Insert("Location", "ID", false, loc);
            } catch (Exception ex) {
              Console.WriteLine(ex.Message);
            }
          }
          transaction.Complete();
          Locations = null;
        }
      } catch (Exception ex) {
        Console.WriteLine(ex.Message);
        throw;
      }
    }
  }
}
