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
            // Returns null when no row matches; with more than one row carrying the same id
            // (e.g. the empty id) the first one.
            return _db.FirstOrDefault<Location>("select * from Locations where wmoid =@0", WmoId);
        }
    }
}
