/*
 * Writes one location back to the Location table by its ID. Location can only be set from outside
 * the class, and Execute throws a plain Exception if it was never set.
 */
using System;

namespace QuareTix.MeteoSyn {
  public class LocationUpateQuery {
    private readonly PetaPoco.Database db;
    private Location location;

    public LocationUpateQuery(PetaPoco.Database db) {
      this.db = db;
    }

    public Location Location {
      private get {
        return location;
      }
      set {
        location = value;
      }
    }

    public void Execute() {
      if (Location == null) {
        throw new Exception("Location parameter not set");
      }

      db.Update("Location", "ID", Location);
    }
  }
}
