/*
 * Keeps the country lists and country bounding boxes for selection. RefreshMembers reloads them at
 * construction and every time a LocationIsSelected event is handled. Both country lists are sorted
 * by the column named after the UI culture's three-letter language code. Lookups convert between
 * wmo2 and wmo3 codes and find a Bounding by two-letter code, returning "--" or a new empty
 * Bounding when nothing matches. Assigning SelectedLocationHolder sets SelectedLocationChanged,
 * and nothing in this class resets it.
 */
using System.Collections.Generic;
using System.Threading;
using QuareTix.Common;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class CountryModel : Handles<LocationIsSelected>, ICountryModel
    {
        public static ILog Log = LogManager.GetLogger(typeof(CountryModel));
        private readonly AllCountriesQuery _allCountriesQuery;
        private readonly BoundingsQuery _boundingsQuery;
        private readonly CountriesWithWeatherFilesQuery _countriesWithWeatherFilesQuery;
        /// <summary>
        /// Starts as an empty list, so GetBounding can search it even if loading fails;
        /// RefreshMembers replaces it.
        /// </summary>
        public List<Bounding> Boundings = new List<Bounding>();
        private bool _selectedLocationChanged;
        private Location _selectedLocationHolder;

        public CountryModel(BoundingsQuery boundingsQuery, AllCountriesQuery allCountriesQuery, CountriesWithWeatherFilesQuery countriesWithWeatherFilesQuery)
        {
            _boundingsQuery = boundingsQuery;
            _allCountriesQuery = allCountriesQuery;
            _countriesWithWeatherFilesQuery = countriesWithWeatherFilesQuery;
            _selectedLocationChanged = false;
            // Loading runs in the constructor; on failure the error is logged and reported, and
            // lists not loaded stay empty.
            RefreshMembers();
        }

        public List<Country> AllCountries { get; set; }
        public List<Country> CountriesWithWeatherFiles { get; set; }
        public Country SelectedCountryHolder { get; set; }

        public bool SelectedLocationChanged
        {
            get { return _selectedLocationChanged; }
        }

        /// <summary>
        /// The setter marks a change on every assignment, including null.
        /// </summary>
        public Location SelectedLocationHolder
        {
            get { return _selectedLocationHolder; }
            set
            {
                _selectedLocationHolder = value;
                _selectedLocationChanged = true;
            }
        }

        public virtual Bounding GetBounding(string iso2)
        {
            if (string.IsNullOrEmpty(iso2))
                iso2 = string.Empty;


            // Compares lower-cased codes, so "DE" matches a row with Iso2 "de". A null argument
            // becomes empty so ToLower can be called on it. No match yields a new Bounding, never
            // null.
            return Boundings.Find(b => b.Iso2.ToLower() == iso2.ToLower()) ?? new Bounding();
        }

        public Bounding GetBoundingForSelectedCountry()
        {
            if (SelectedCountryHolder == null)
                return new Bounding();

            // The selected country's wmo2 serves as the two-letter code for the lookup.
            return GetBounding(SelectedCountryHolder.wmo2);
        }

        public void Handle(LocationIsSelected args)
        {
            RefreshMembers();
        }

        public string Iso2ToIso3(string iso2)
        {
            // Returns "--" when the list is missing or no country has this wmo2.
            var found = AllCountries == null ? null : AllCountries.Find(l => l.wmo2 == iso2);
            if (found == null)
                return "--";

            return found.wmo3;
        }

        public string Iso3ToIso2(string iso3)
        {
            // Relies on AllCountries being set. After RefreshMembers runs, it holds the loaded
            // list or, on failure, at least an empty one.
            var found = AllCountries.Find(l => l.wmo3 == iso3);
            if (found == null)
                return "--";

            return found.wmo2;
        }

        public void SetSelectedCountryHolder(string selectedCountry)
        {
            // Becomes null when no country has this wmo3.
            SelectedCountryHolder = AllCountries.Find(l => l.wmo3 == selectedCountry);
        }

        private void RefreshMembers()
        {
            // An exception is logged and reported as ErrorOccured; each list is replaced in turn,
            // so a failure midway mixes new and old lists, and a country list never loaded is empty.
            try
            {
                // The UI culture's three-letter code names the sort column; a German UI, for
                // example, gives deu. The code spa is rewritten to esp before being passed to the
                // queries.
                var isoLanguageName = Thread.CurrentThread.CurrentUICulture.ThreeLetterISOLanguageName;
                if (isoLanguageName.Equals("spa"))
                    isoLanguageName = "esp";

                Boundings = _boundingsQuery.Execute();
                _allCountriesQuery.SortLang = isoLanguageName;
                AllCountries = _allCountriesQuery.Execute();
                _countriesWithWeatherFilesQuery.Lang = isoLanguageName;
                CountriesWithWeatherFiles = _countriesWithWeatherFilesQuery.Execute();
            }
            catch (System.Exception e)
            {
                Log.Error(e);
                DomainEvents.Raise(new ErrorOccured { Message = e.Message });
                AllCountries = AllCountries ?? new List<Country>();
                CountriesWithWeatherFiles = CountriesWithWeatherFiles ?? new List<Country>();
            }
        }
    }
}
