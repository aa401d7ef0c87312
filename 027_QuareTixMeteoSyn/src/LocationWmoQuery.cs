/*
 * Finds the first location whose WmoId equals the WmoId property, or null when none matches;
 * Execute is virtual so a subclass can replace the lookup.
 */
namespace QuareTix.MeteoSyn {
  public class LocationWmoQuery {
    private readonly PetaPoco.Database db;
    private string wmoId;

    public LocationWmoQuery(PetaPoco.Database db) {
      this.db = db;
    }

    public string WmoId {
      get {
        return wmoId;
      }
      set {
        wmoId = value;
      }
    }

    public virtual Location Execute() {
      return db.FirstOrDefault<Location>("WHERE WmoId = @0", WmoId);
    }
  }
}
