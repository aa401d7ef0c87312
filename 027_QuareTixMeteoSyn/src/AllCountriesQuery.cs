/*
 * Loads all countries through PetaPoco by putting a sort language into the shared AllCountries SQL
 * template.
 */
using System.Collections.Generic;
using System.Linq;
using PetaPoco;

namespace QuareTix.MeteoSyn
{
    class AllCountriesQuery
    {
        #region Constructor
        public AllCountriesQuery(PetaPoco.Database db)
        {
            _db = db;
        }
        #endregion

        #region Properties
        public virtual string SortLang { get; set; }
        #endregion

        #region Query
        internal virtual List<Country> Execute()
        {
            // SortLang is written into the SQL text rather than bound as a parameter. An empty
            // value, or one with any non-letter such as "en-GB", is replaced by the default, and
            // SortLang keeps that default afterwards.
            if (string.IsNullOrEmpty(SortLang) || !SortLang.All(char.IsLetter))
                SortLang = Constants.DefaultLanguage;

            return _db.Fetch<Country>(string.Format(Queries.AllCountries, SortLang));
        }
        #endregion

        #region Member Variables
        readonly PetaPoco.Database _db;
        #endregion

    }
}
