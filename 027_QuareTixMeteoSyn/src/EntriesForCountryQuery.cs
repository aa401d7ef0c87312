/*
 * Fetches the name records of one country's locations, with every translation column and the
 * Display flag. It returns one LocationName per distinct row, ordered by the original name.
 */
using System;
using System.Collections.Generic;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    class EntriesForCountryQuery
    {
        #region Constructor
        public EntriesForCountryQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public String Country { get; set; }
        #endregion

        #region Query
        public List<LocationName> Execute()
        {
            // Countrycode is tied both to the bound parameter @0 and to locations.Country, and
            // Original is tied to the location's Name. So only names used by at least one location
            // of that country come back, and DISTINCT drops the copies made when several locations
            // share a name.
            return _db.Fetch<LocationName>(
            @"-- EntriesForCountryQuery.cs
            SELECT DISTINCT 
                names.ID AS ID, 
                names.Original AS Original, 
                names.German AS German, 
                names.English AS English,
                names.Spanish AS Spanish,
                names.Italian AS Italian,
				names.Polish AS Polish,
				names.Russian AS Russian,
				names.Turkish AS Turkish,
				names.French AS French,
                names.Display AS Display,
                names.Countrycode AS Countrycode 
            FROM 
                tblLocations AS locations, 
                tblLocationNames AS names 
            WHERE locations.Country = Countrycode AND Countrycode = @0 AND Original = locations.Name 
            ORDER BY Original", this.Country);
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
