/*
 * Loads every country row, sorted by the column named in SortLang, through the PetaPoco database
 * given to the constructor.
 */
using System.Collections.Generic;
using System.Linq;
using PetaPoco;

namespace QuareTix.MeteoSynModul
{
    public class AllCountriesQuery
    {
        private readonly PetaPoco.Database _db;

        public AllCountriesQuery(PetaPoco.Database db)
        {
            _db = db;
        }

        public virtual string SortLang { get; set; }

        public virtual List<Country> Execute()
        {
            // SortLang is put into the SQL text as a column name, not bound as a parameter. An
            // empty value, or any value with a non-letter such as "en-US", is replaced by deu and
            // stored back.
            if (string.IsNullOrEmpty(SortLang) || !SortLang.All(char.IsLetter))
                SortLang = "deu";

            return _db.Fetch<Country>(string.Format("SELECT * FROM countries ORDER BY {0} ASC", SortLang));
        }
    }
}
