/*
 * Connects a list view of countries and their locations to the country and city models. The
 * constructor registers with the view, fills the country list and subscribes to CountryIsUpdated
 * so that a changed country reloads its cities. Selecting a country stores it in the country
 * model, reloads its cities and pushes country, cities, states and selected location into the
 * view. Location choices and deletions are not applied here but published as LocationIsSelected
 * domain events for other listeners.
 */
using System;
using System.IO;
using System.Linq;
using System.Reactive.Concurrency;
using System.Reactive.Linq;
using System.Windows.Forms;
using QuareTix.Common;

namespace QuareTix.MeteoSynModul
{
    public class ListPresenter : LocationPresenterBase, IPresenter
    {
        private readonly ListView _view;
        private readonly WbvLocationModel _wbvLocationModel;

        public ListPresenter(ListView view, ICountryModel countryModel, ICitiesModel citiesModel, IMeteoSynApi meteoSynApi, WbvLocationModel wbvLocationModel)
            : base(countryModel, citiesModel, meteoSynApi)
        {
            CountryModel.CountriesWithWeatherFiles.Cast<Country>().ToObservable().Throttle(TimeSpan.FromMilliseconds(20)).SubscribeOn(Scheduler.TaskPool).Subscribe(c =>
            {
                Console.WriteLine(c.deu);
            });
            _view = view;
            _wbvLocationModel = wbvLocationModel;
            // The view gets its back reference to the presenter before any data is pushed into it.
            _view.AttachPresenter(this);
            _view.SetCountries(CountryModel.CountriesWithWeatherFiles);
            // The handler stays registered for the presenter's lifetime; each CountryIsUpdated
            // reloads the cities for the event's country code.
            DomainEvents.Register<CountryIsUpdated>(s =>
                                                        {
                                                            SetCitiesInViewForSelectedCountry(s.CountryCode);
                                                        });
            
            // Without a stored country the constructor stops here, and the city list stays
            // unfilled until a country is chosen.
            if (countryModel.SelectedCountryHolder == null)
            {
                return;
            }
            CountrySelected(countryModel.SelectedCountryHolder.wmo3);
            SetSelectedLocation();
        }

        public void AllowInterpolation(bool withInterpolation)
        {
            _view.ShowInterpolationButton(withInterpolation);
        }

        public void CountrySelected(Country selectedCountry)
        {
            CountryModel.SelectedCountryHolder = selectedCountry;
            SetCitiesInViewForSelectedCountry(CountryModel.SelectedCountryHolder.wmo3);
        }

        public void Delete(Location loc)
        {
            _wbvLocationModel.DeleteLocation(loc);
            // After a deletion a selection of null is published so that listeners clear their
            // current location.
            DomainEvents.Raise(new LocationIsSelected { Location = null });
        }

        public void HideView(object s, EventArgs e)
        {
            _view.Hide();
        }

        public bool LocationFileExists(Location loc)
        {
            return File.Exists(loc.FileName);
        }

        public void PropagateSelectedCity(Location location)
        {
            DomainEvents.Raise(new LocationIsSelected { Location = location });
        }

        public void RefreshSelectedCountryInView()
        {
            if (CountryModel.SelectedCountryHolder == null)
            {
                return;
            }
            // The city model is reloaded on the calling thread; only the view updates below are
            // moved to the UI thread.
            CityModel.GetCitiesFor(CountryModel.SelectedCountryHolder.wmo3);
            // BeginInvoke queues the updates on the view's UI thread and returns at once, so this
            // method can be called from event handlers on other threads.
            _view.BeginInvoke((MethodInvoker)(() =>
            {
                _view.SetSelectedCountry(CountryModel.SelectedCountryHolder);
                _view.SetCities(CityModel.Cities);
                _view.SetStates(CityModel.States);
                _view.SetSelectedLocation(CityModel.SelectedLocationHolder);
            }));
        }

        public void SetParent(System.Windows.Forms.TabPage parent)
        {
            _view.Parent = parent;
        }

        public void ShowView()
        {
            _view.Show();
            if (CountryModel.SelectedCountryHolder == null)
            {
                return;
            }
            RefreshSelectedCountryInView();
        }

        public void ViewIsEntered()
        {
            _view.SetCountries(CountryModel.CountriesWithWeatherFiles);
            _view.SetSelectedCountry(CountryModel.SelectedCountryHolder);
        }

        private void SetCitiesInViewForSelectedCountry(string iso3)
        {
            try
            {
                // An empty code falls back to the country of the currently selected location. If
                // that lookup throws, for instance because no location is selected, "DEU" is used
                // instead.
                if (iso3 == string.Empty)
                {
                    iso3 = CityModel.SelectedLocationHolder.Country;
                }
            }
            catch (Exception)
            {
                iso3 = "DEU";
            }
            CityModel.GetCitiesFor(iso3, true);
            RefreshSelectedCountryInView();
        }

        private void SetSelectedLocation()
        {
            // Takes the first city whose Country equals the selected country's wmo3 code; when
            // none matches, the view is left as it is.
            Location loc = CityModel.Cities.Find(l => l.Country == CountryModel.SelectedCountryHolder.wmo3);
            if (loc != null)
            {
                _view.SetSelectedLocation(loc);
            }
        }
    }
}
