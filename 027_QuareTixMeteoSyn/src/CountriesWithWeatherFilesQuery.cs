/*
 * Returns the countries that have locations with TWD_MIN = 1. Each comes back as a Country whose
 * Name is taken from the chosen language column and whose Description holds the country code.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    class CountriesWithWeatherFilesQuery
    {
        #region Constructor
        public CountriesWithWeatherFilesQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public String Lang { get; set; }
        #endregion

        #region Query
        public virtual List<Country> Execute()
        {
            // Lang becomes a column name in the SQL, so it must be one word made only of letters.
            // Otherwise the default language is written back into Lang and used instead.
            if (String.IsNullOrEmpty(this.Lang) || !this.Lang.All(Char.IsLetter))
                this.Lang = Constants.DefaultLanguage;

            // For example, Lang "German" selects tblLocationNames.German AS Name. DISTINCT folds
            // locations that yield the same name and code into one row.
            return _db.Fetch<Country>(@"-- CountriesWithWeatherFilesQuery.cs
                                            SELECT DISTINCT 
                                            tblLocationNames." + this.Lang + @" AS Name, 
                                            Countrycode AS [Description] 
                                            FROM 
                                            tblLocations AS locations, 
                                            tblLocationNames 
                                            WHERE 
                                            Name = Original AND 
                                            TWD_MIN = 1 
                                            ORDER BY Name");
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
