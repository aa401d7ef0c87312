/*
 * Lists each country that has at least one row in locations, joined on locations.Country =
 * countries.wmo3. DISTINCT removes the duplicates the join produces, and the result is sorted by
 * the language column named in Lang.
 */
using System.Collections.Generic;
using System.Linq;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class CountriesWithWeatherFilesQuery
    {
        private readonly PetaPoco.Database _db;

        public CountriesWithWeatherFilesQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public string Lang { get; set; }

        public virtual List<Country> Execute()
        {
            // Lang becomes part of the SQL text, so a value that is empty or not all letters is
            // replaced by deu and written back to Lang.
            if (string.IsNullOrEmpty(Lang) || !Lang.All(char.IsLetter))
                Lang = "deu";

            return _db.Fetch<Country>(string.Format("SELECT  DISTINCT countries.* From countries,locations  where locations.Country=countries.wmo3  ORDER BY countries.{0} ASC", Lang));
        }
    }
}
