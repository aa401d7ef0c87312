/*
 * Looks up a stored location that matches the given Location's Name, Country, GStart and GEnd. It
 * returns that row's ID, or Guid.Empty when no row matches.
 */
using System;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    public class LocationIsInDb
    {
        #region Constructor
        public LocationIsInDb(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public Location Location { get; set; }
        #endregion

        #region Query
        public virtual Guid Execute()
        {
            Location location;
            
            // All four values are bound as parameters @0 to @3, so Location must be set first.
            // FirstOrDefault gives null when nothing matches, and when several rows match only the
            // first is used.
            location = _db.FirstOrDefault<Location>(@"-- LocationIsInDb.Execute
										SELECT 
											ID, 
											Name, 
											Alt, 
											GStart, 
											GEnd, 
											Lat, 
											Lon, 
											Tz, 
											NONAME01FAKQFRT2_0 AS Link, 
											Country, 
											ReadDate
										FROM 
											tblLocations 
												WHERE 
											Name = @0 
												AND Country = @1 
													AND GStart = @2 
														AND GEnd = @3",
                this.Location.Name, this.Location.Country, this.Location.GStart, this.Location.GEnd);

            return location == null ? Guid.Empty : location.ID;
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion
    }
}
