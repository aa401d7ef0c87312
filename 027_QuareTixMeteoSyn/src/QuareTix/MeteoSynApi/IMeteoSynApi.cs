using System;
using System.Collections.Generic;
using QuareTix.MeteoSyn;

namespace QuareTix.MeteoSynApi
{
    /// <summary>
    /// Column by which the country names are sorted.
    /// </summary>
    public enum Sortlanguage
    {
        eng,
        deu,
        fra,
        ita,
        esp,
        ptg,
        rus
    }

    /// <summary>
    /// The location database as the main program uses it.
    /// </summary>
    public interface IMeteoSynApi
    {
        void InitializeDatabase(bool force = false);

        List<Country> GetAllCountries(Sortlanguage sortLanguage);

        List<LocationName> GetLocationNamesForCountry(string iso3Code);

        Location GetLocation(LocationName locationName);

        Guid ImportWbv(string wbv);
    }
}
