using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Looks up one location by its WMO station id; set WmoId before calling Execute.
    /// </summary>
    public class LocationWmoQuery
    {
        private readonly PetaPoco.Database _db;

        public LocationWmoQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public string WmoId { get; set; }


        public virtual Location Execute()
        {
            // SingleOrDefault returns null when no row matches and throws when more than one row
            // carries the same id.
            return _db.SingleOrDefault<Location>("select * from Locations where wmoid =@0", WmoId);
        }
    }
}
