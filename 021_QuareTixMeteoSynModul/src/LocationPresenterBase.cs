/*
 * Shared location-selection logic over a country model, a city model and a MeteoSynApi reference.
 * Picking a country loads that country's cities by its wmo3 code, and city lists are narrowed
 * first by state and then by a search string. The parameterless constructor leaves all three
 * references null, so any method that uses them needs the other constructor.
 */
using System;
using System.Collections.Generic;
using System.Threading;

namespace QuareTix.MeteoSynModul
{
    public class LocationPresenterBase
    {
        public readonly ICountryModel CountryModel;
        public readonly IMeteoSynApi MeteoSynApi;
        public ICitiesModel CityModel;

        public LocationPresenterBase(ICountryModel countryModel, ICitiesModel citiesModel, IMeteoSynApi meteoSynApi)
        {
            CountryModel = countryModel;
            MeteoSynApi = meteoSynApi;
            CityModel = citiesModel;
        }

        public LocationPresenterBase()
        {
        }

        /// <summary>
        /// Cities are loaded only when the country model resolved the name to a holder; otherwise
        /// the city model is not touched.
        /// </summary>
        public void CountrySelected(string selectedCountry)
        {
            CountryModel.SetSelectedCountryHolder(selectedCountry);
            if (CountryModel.SelectedCountryHolder != null)
                CityModel.GetCitiesFor(CountryModel.SelectedCountryHolder.wmo3);
        }

        /// <summary>
        /// If narrowing by state throws, the search runs over all cities. A filter with no matches
        /// is replaced by a new empty list.
        /// </summary>
        public List<Location> FilterCities(string search, string bundesland)
        {
            List<Location> states;
            try
            {
                states = GetCitiesForState(bundesland);
            }
            catch (Exception)
            {
                states = CityModel.Cities;
            }
            var filter = new FilteredCities(states, search);
            if (filter.Count == 0)
                return new List<Location>();
            return filter;
        }

        public List<Location> GetCitiesForState(string state)
        {
            // A null or empty state means no state filter, so the full city list itself is
            // returned.
            if (String.IsNullOrEmpty(state))
                return CityModel.Cities;
            return new CitiesForState(CityModel.Cities, state);
        }

        /// <summary>
        /// Returns the UI culture's three-letter ISO code, with "spa" mapped to "esp"; for example,
        /// German gives "deu".
        /// </summary>
        public string GetDisplayMember()
        {
            if (Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName == "spa")
                return "esp";
            return Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName;
        }

        public ICollection<Country> GetListOfCountries()
        {
            return CountryModel.AllCountries;
        }

        public void RefreshCitiesModel()
        {
            CityModel.Refresh();
        }

        public void SetSelectedCountry(Country selectedCountry)
        {
            CountryModel.SelectedCountryHolder = selectedCountry;
        }

        public void ShowInFolder(Location location)
        {
            FileHelper.OpenInExplorerAndSelect(location.FileName);
        }
    }
}
