/*
 * Holds the cities and states of one country for selection, and remembers which location is
 * selected. GetCitiesFor and Refresh load both lists through GetAll, which sets Country on each
 * query object before executing it. The constructor loads the country the API reports as selected,
 * then picks the city whose FileName matches the API's selected location, or else the one named
 * Berlin. It clears the change flag last, so construction itself does not count as a change.
 */
using System;
using System.Collections.Generic;
using QuareTix.Common;
using log4net;

namespace QuareTix.MeteoSynModul
{
    [System.Diagnostics.DebuggerDisplay("{Cities[0].Country} Cities[0].Name")]
    public class CitiesModel : ICitiesModel
    {
        public static ILog Log = LogManager.GetLogger(typeof(CitiesModel));
        private readonly CitiesForCountryQuery _citiesForCountryQuery;
        private readonly StatesForCountryQuery _statesForCountryQuery;
        /// <summary>
        /// Country last passed to GetCitiesFor, after the DEU default is applied; Refresh reloads
        /// it.
        /// </summary>
        private string _lastCountry;
        private Location _selectedLocationHolder;

        public CitiesModel(IMeteoSynApi meteoSynApi, CitiesForCountryQuery citiesForCountryQuery, StatesForCountryQuery statesForCountryQuery)
        {
            _citiesForCountryQuery = citiesForCountryQuery;
            _statesForCountryQuery = statesForCountryQuery;
            States = new List<string>();
            GetCitiesFor(meteoSynApi.GetSelectedCountry());

            var selectedLocation = meteoSynApi.GetSelectedLocation();
            SelectedLocationHolder = new Location();
            if (Cities != null)
            {
                // The API's selected location is compared with FileName, not with the city name.
                var location = Cities.Find(l => l.FileName == selectedLocation);
                if (location == null)
                {
                    // If neither lookup matches, null is assigned; the getter then hands out a new
                    // empty Location instead.
                    location = Cities.Find(l => l.Name == "Berlin");
                }
                SelectedLocationHolder = location;
            }

            // Must come after the assignments above, because the setter sets the flag to true for
            // any non-null location.
            SelectedLocationsIsChanged = false;
        }

        public List<Location> Cities { get; set; }
        public bool SelectedLocationsIsChanged { get; set; }
        public List<string> States { get; set; }


        /// <summary>
        /// The getter never returns null, because it lazily creates an empty Location. The setter
        /// sets the change flag to true for a location and to false for null.
        /// </summary>
        public Location SelectedLocationHolder
        {
            get
            {
                if (_selectedLocationHolder == null)
                    _selectedLocationHolder = new Location();

                return _selectedLocationHolder;
            }

            set
            {
                _selectedLocationHolder = value;
                if (value == null)
                    SelectedLocationsIsChanged = false;
                else
                    SelectedLocationsIsChanged = true;
            }
        }

        public List<Location> GetCitiesFor(string country)
        {
            // A null or empty country falls back to DEU.
            if (string.IsNullOrEmpty(country))
                country = "DEU";

            try
            {
                _lastCountry = country;
                GetAll(country);
                return Cities;
            }
            catch (Exception e)
            {
                // Failures are logged at Error; Cities keeps whatever GetAll assigned before
                // the error, and that list is returned.
                Log.Error(e);
                return Cities ?? new List<Location>();
            }
        }

        public void Refresh()
        {
            // Reloads the remembered country. Unlike GetCitiesFor, this does not catch exceptions
            // from the queries.
            GetAll(_lastCountry);
        }

        public List<Location> GetCitiesFor(string country, bool force)
        {
            _lastCountry = "xxx";
            return GetCitiesFor(country);
        }

        public void SetSelectedLocationHolder(string selectedLocation)
        {
            if (Cities == null)
                return;

            // A FileName with no match assigns null, and the setter then clears the flag; the next
            // line sets it to true again regardless.
            SelectedLocationHolder = Cities.Find(l => l.FileName == selectedLocation);
            SelectedLocationsIsChanged = true;
        }

        public Location GetCity(string country, string city)
        {
            // Searches only the currently loaded Cities, comparing lower-cased names, and returns
            // null when none match.
            return Cities.Find(l => l.Name.ToLower() == city.ToLower());
        }

        private void GetAll(string country)
        {
            _citiesForCountryQuery.Country = country;
            // Cities is replaced before States is queried. If the states query throws, Cities
            // already holds the new country while States still holds the previous one.
            Cities = _citiesForCountryQuery.Execute();
            _statesForCountryQuery.Country = country;
            States = _statesForCountryQuery.Execute();
        }
    }
}
