/*
 * Loads the location whose ID column matches the ID property, passed as its string form and
 * compared with a case-insensitive collation; returns null when no row matches.
 */
using System;

namespace QuareTix.MeteoSyn {
  public class LocationGetQuery {
    private readonly PetaPoco.Database db;
    private Guid iD;

    public LocationGetQuery(PetaPoco.Database db) {
      this.db = db;
    }

    public Guid ID {
      get {
        return iD;
      }
      set {
        iD = value;
      }
    }

    public virtual Location Execute() {
      return db.SingleOrDefault<Location>("WHERE ID = @0 COLLATE SQL_Latin1_General_CP1_CI_AS", ID.ToString());
    }
  }
}
