/*
 * Connects a map view and a map API to the country and city models. It turns user actions
 * (choosing a country, panning the map, a postal code search, picking a city) into marker updates
 * and selection events. Map changes go through the fluent _mapApi chain, usually between
 * BlockUpdate and UnBlockUpdate so markers are redrawn in one pass. The selected country and
 * location live in the shared CountryModel and CityModel holders. View updates that may arrive
 * from other threads are queued with BeginInvoke.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows.Forms;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
    public class MapPresenter : LocationPresenterBase, IPresenter
    {
        private readonly IMapApi _mapApi;
        private readonly MapView _view;
        private readonly WebHelper _webHelper;
        /// <summary>
        /// Written by SearchLocation on a worker task and read by SearchSuccess after the await, so
        /// the search must finish before the result is shown.
        /// </summary>
        private Location _postalCodeSearchResult;

        public MapPresenter(MapView view, IMapApi mapApi, ICountryModel countryModel, ICitiesModel citiesModel,
            IMeteoSynApi meteoSynApi, WebHelper webHelper) :
            base(countryModel, citiesModel, meteoSynApi)
        {
            _view = view;
            _mapApi = mapApi;
            _webHelper = webHelper;
            _view.AttachPresenter(this);
            _view.SetCountries(countryModel.CountriesWithWeatherFiles);
            // A country update from elsewhere reloads the city list; an empty code falls back to
            // the selected location's country.
            DomainEvents.Register<CountryIsUpdated>(s => SetCitiesInViewForSelectedCountry(s.CountryCode));
        }

        public void AllowInterpolation(bool withInterpolation)
        {
            _view.ShowInterpolationButton(withInterpolation);
        }

        /// <summary>
        /// As an async void method, callers don't wait for the reachability check; the view is set
        /// offline only once that check completes.
        /// </summary>
        public async void CountrySelected(string selectedCountry)
        {
            base.CountrySelected(selectedCountry);
            SetSelectedCountryInView();
            if (await _webHelper.MapServerIsReachableAsync() == false)
                _view.SetOffLine();
        }

        public List<Location> GetCitiesInBorder(Border border)
        {
            // The returned list is built from all loaded cities and the given border.
            return new CitiesInBorder(CityModel.Cities, border);
        }

        public void GetCity(string id)
        {
            foreach (Location city in CityModel.Cities)
            {
                // The id is wrapped in braces before parsing, so it must be a bare GUID string; a
                // malformed id makes the Guid constructor throw. Every matching city raises the
                // event, not only the first.
                if (city.ID.Equals(new Guid("{" + id + "}")))
                {
                    DomainEvents.Raise(new LocationIsSelected { Location = city });
                    CityModel.SelectedLocationHolder = city;
                }
            }
        }

        public void HideView(object s, EventArgs e)
        {
            _view.Hide();
        }

        public void InitMap(Location city)
        {
            _mapApi.SetCity(city).CenterMap();
        }

        public void MarkCitiesInMap(IList<Location> cities)
        {
            // An empty list leaves the existing markers on the map untouched.
            if (cities.Count > 0)
            {
                _mapApi
                    .RemoveAllMarker()
                    .BlockUpdate()
                    .SetMarkerFor(cities)
                    .CenterMap()
                    .UnBlockUpdate();
            }
        }

        public void MarkCity(Location city)
        {
            _mapApi
                .RemoveAllMarker()
                .BlockUpdate()
                .SetCity(city)
                .CenterMap()
                .AddSpecialMarker()
                .UnBlockUpdate();
        }

        public List<Location> MarkNearestCities(Location loc)
        {
            NearestCities nc = new NearestCities();
            // The nearest list is both drawn as markers (at most 99 of them) and returned to the
            // caller.
            List<Location> nearest = nc.GetNearest(CityModel.Cities, loc);
            SetMarkersFromList(nearest);
            return nearest;
        }

        public async void PostalCodeSearch(Country country, string text)
        {
            DomainEvents.Raise(new Notice { Message = string.Empty });
            // Texts of length 0 or 1 skip the search and only hide the busy image; for example "8"
            // hides it, while "80" searches.
            if (text.Length > 1)
            {
                // The lookup runs off the UI thread; SearchSuccess runs after the await and reads
                // the field the task wrote.
                await TaskEx.Run(() => SearchLocation(country, text));
                SearchSuccess();
            }
            else
            {
                _view.HideBusyImage();
            }
        }

        public void SetActualBorders(string jsBborder)
        {
            // Throttles redraws: cities are re-marked only when the map API allows it, and
            // MapUpdateIsNotPossibleFor(5) then locks further updates, so rapid border changes
            // don't each re-mark every city.
            if (_mapApi.CheckIfMapUpdateIsPossible())
            {
                _mapApi.MapUpdateIsNotPossibleFor(5);
                var border = JsonConvert.DeserializeObject<Border>(jsBborder);
                IList<Location> cities = GetCitiesInBorder(border);
                MarkCitiesInMap(cities);
            }
        }

        public void SetBoundingForSelectedCountry()
        {
            if (CountryModel.SelectedCountryHolder == null)
                return;

            Bounding bounding = CountryModel.GetBoundingForSelectedCountry();
            _mapApi.RemoveAllMarker().SetBounds(bounding);
        }

        public void SetMarkersFromList(IList<Location> nearestCities)
        {
            // BlockUpdate is also called again for each city in the loop; a single UnBlockUpdate
            // follows the loop.
            _mapApi.RemoveAllMarker().BlockUpdate();

            int index = 0;
            foreach (var city in nearestCities)
            {
                index++;
                // index is incremented before the check, so only the first 99 cities get markers:
                // the 100th has index 100 and is skipped, though the loop still walks every
                // remaining item.
                if (index < 100)
                    _mapApi.SetCity(city).BlockUpdate().AddSpecialMarker();
            }
            _mapApi.UnBlockUpdate();
        }

        public void SetParent(TabPage parent)
        {
            _view.Parent = parent;
        }

        public void SetSelectedCity(Location location)
        {
            DomainEvents.Raise(new LocationIsSelected { Location = location });
            MarkCity(location);
            CityModel.SelectedLocationHolder = location;
        }

        public void SetSelectedCountryInView()
        {
            if (CountryModel.SelectedCountryHolder == null)
                return;

            CityModel.GetCitiesFor(CountryModel.SelectedCountryHolder.wmo3);
            // Cities load on the calling thread, while the view and map updates are queued on the
            // view's thread without waiting, so this method returns before they run.
            _view.BeginInvoke(new MethodInvoker(() =>
                {
                    _view.SetSelectedCountry(CountryModel.SelectedCountryHolder);
                    _view.SetCities(CityModel.Cities);
                    _view.SetStates(CityModel.States);
                    SetBoundingForSelectedCountry();
                    if (CityModel.SelectedLocationHolder != null)
                        _mapApi.SetCity(CityModel.SelectedLocationHolder).AddSpecialMarker();
                }));
        }

        public void SetSelectedLocationInView()
        {
            if (CityModel.SelectedLocationHolder == null)
                return;

            // Only the view update is queued; the marker chain below runs immediately on the
            // calling thread.
            _view.BeginInvoke(new MethodInvoker(()=>
                {_view.SetSelectedLocation(CityModel.SelectedLocationHolder);}));

            _mapApi.RemoveAllMarker()
                .SetCity(CityModel.SelectedLocationHolder)
                .AddSpecialMarker()
                .CenterMap();
        }

        public void ShowSearchResults(Location loc)
        {
            if (loc == null)
            {
                // A null result means no location was found: the notice is raised, the busy image
                // is hidden, and no messages are sent.
                DomainEvents.Raise(new Notice { Message = Properties.Resources.RS_ZipNotFound });
                _view.HideBusyImage();
                return;
            }

            var wrapper = new MapApiLocation(loc);
            var nc = new NearestCities();
            var nearest = nc.GetNearest(CityModel.Cities, loc);

            wrapper.nearest = nearest;
            // Broadcasts the location wrapped with its nearest cities, then a not-busy message;
            // the view's list then shows only those nearest cities.
            MessageBus<MapApiLocation>.Instance.SendMessage(null, wrapper);
            MessageBus<NotBusyMessage>.Instance.SendMessage(this, new NotBusyMessage());
            _view.SetCities(nearest);
        }

        public async void ShowView()
        {
            _view.SetOnline();
            _view.Show();
            if (CountryModel.SelectedCountryHolder != null)
            {
                SetCitiesInViewForSelectedCountry(CountryModel.SelectedCountryHolder.wmo3);
                // Reachability is checked only when a country is selected; otherwise the view
                // stays online.
                if (await  _webHelper.MapServerIsReachableAsync() == false)
                    _view.SetOffLine();
            }
        }

        public void ViewIsEntered()
        {
            _view.SetCountries(CountryModel.CountriesWithWeatherFiles);
        }

        private void SearchLocation(Country country, string text)
        {
            PostalCodeSearch pcs = new PostalCodeSearch();
            _postalCodeSearchResult = pcs.SearchLocationFor(country.wmo2, text);
        }

        private void SearchSuccess()
        {
            ShowSearchResults(_postalCodeSearchResult);
            _view.SearchSuccess();
        }

        private void SetCitiesInViewForSelectedCountry(string iso3)
        {
            // An empty code falls back to the selected location's country, so
            // SelectedLocationHolder must be set in that case.
            if (iso3 == string.Empty)
            {
                iso3 = CityModel.SelectedLocationHolder.Country;
            }
            CityModel.GetCitiesFor(iso3);
            // An empty city list leaves the view's list unchanged.
            if (CityModel.Cities.Count>0)
                _view.SetCities(CityModel.Cities);
            SetSelectedCountryInView();
            SetSelectedLocationInView();
            SetBoundingForSelectedCountry();
        }
    }
}
