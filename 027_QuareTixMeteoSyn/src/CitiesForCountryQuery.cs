/*
 * Lists the locations of one country, sorted by name. Only locations whose name has a
 * tblLocationNames row flagged Display = 1 are kept.
 */
using System;
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    class CitiesForCountryQuery
    {
        #region Constructor
        public CitiesForCountryQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        /// <summary>
        /// Country code compared with tblLocations.Country; set it before calling Execute.
        /// </summary>
        public String Country { get; set; }
        #endregion

        #region Query
        public List<Location> Execute()
        {
            // Country is bound as parameter @0 and is not spliced into the text. The comma join
            // pairs each location with the name rows whose Original equals its Name. Each column
            // is aliased to the matching Location property for PetaPoco's name-based mapping.
            return _db.Fetch<Location>(
            @"-- CitiesForCountryQuery.cs
            SELECT 
                locations.ID AS ID,
                locations.Name AS Name,
                locations.Alt AS Alt, 
                locations.GStart AS GStart, 
                locations.GEnd AS GEnd, 
                locations.Lat AS Lat, 
                locations.Lon AS Lon, 
                locations.Tz AS Tz, 
                locations.Link AS Link 
            FROM 
                tblLocations AS locations, 
                tblLocationNames AS names 
            WHERE 
                locations.Country = @0 AND 
                locations.Name = names.Original AND 
                names.Display = 1 
            ORDER BY 
                locations.Name", this.Country);
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
