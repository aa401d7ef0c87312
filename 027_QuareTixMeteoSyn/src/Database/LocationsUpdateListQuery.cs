/*
 * Updates each location in Locations by ID within one transaction, logging and skipping any row
 * whose update throws. Every other exception, such as one from a null Locations, is only logged,
 * so Execute never throws to its caller.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.MeteoSyn.Database {
  public class LocationsUpdateListQuery {
    private readonly PetaPoco.Database db;
    private IEnumerable<Location> locations;

    public IEnumerable<Location> Locations {
      get {
        return locations;
      }
      set {
        locations = value;
      }
    }

    public LocationsUpdateListQuery(PetaPoco.Database db) {
      this.db = db;
    }

    public void Execute() {
      try {
        using (var transaction = db.GetTransaction()) {
          foreach (var loc in Locations) {
            try {
              db.Update("Location", "ID", loc);
            } catch (Exception ex) {
              Console.WriteLine(ex.Message);
            }
          }
          transaction.Complete();
          Locations = null;
        }
      } catch (Exception ex) {
        Console.WriteLine(ex.Message);
      }
    }
  }
}
