/*
 * Lets the user pick a meteo location by country and then by location, and keeps a view model and
 * a notify callback in step with that choice. Initialize must run first: it loads the countries,
 * preselects a country and location from the stored meteo file's header, then wires the view
 * model's commands and hands the model to the view. Changing the country reloads that country's
 * locations from the MeteoSyn API and selects the first one. A location change resolves the full
 * Location and passes it to the callback. The m_Countries and m_Locations dictionaries, keyed by
 * ID, mirror the model's Countries and Locations lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.ViewModels;
using QuareTix.Common;
using QuareTix.MeteoSynApi;
using QuareTix.MeteoSyn;
using System.IO;
using System.Threading;
using System.Windows.Input;

namespace QuareTix.PV.Main.Meteo
{
    public class MeteoFastSelectionPresenter
    {
        /// <summary>
        /// Keyed by Country.ID and replaced wholesale by SetCountries; both country lookups in this
        /// class depend on it.
        /// </summary>
        private Dictionary<Guid, Country> m_Countries;
        /// <summary>
        /// Keyed by LocationName.ID and holds only the currently selected country's locations.
        /// </summary>
        private Dictionary<Guid, LocationName> m_Locations;
        private Dictionary<Guid, DbCountryViewModel> m_CountriesMapper;

        IMeteoSynApi m_MeteoSynApi;
        Action<Location> m_NotifyOnChanging;
        /// <summary>
        /// Its returned Guid is discarded by OnShowExtendedSelection.
        /// </summary>
        Func<Guid> m_OnOnShowExtendedSelection;

        IDbEditView<MeteoFastSelectionViewModel> m_View;
        MeteoFastSelectionViewModel m_ControlModel;
        string m_SelectedMeteoFileName;

        public MeteoFastSelectionPresenter(IDbEditView<MeteoFastSelectionViewModel> view, Func<Guid> onOnShowExtendedSelection, Action<Location> notifyOnChanging, string selectedMeteoFileName)
        {
            m_Countries = new Dictionary<Guid,Country>();
            m_Locations = new Dictionary<Guid,LocationName>();
            m_CountriesMapper = new Dictionary<Guid,DbCountryViewModel>();
            m_NotifyOnChanging = notifyOnChanging;
            m_View = view;
            m_ControlModel = new MeteoFastSelectionViewModel();
            m_MeteoSynApi = new QuareTix.MeteoSynApi.MeteoSynApi();
            m_OnOnShowExtendedSelection = onOnShowExtendedSelection;
            m_SelectedMeteoFileName = selectedMeteoFileName;
        }

        /// <summary>
        /// A null name leaves the current selection as it is; any other name is stored even when
        /// the file does not exist or its country is not listed, in which case nothing is reselected.
        /// </summary>
        public void SelectLocation(string meteoFileName)
        {
            if (meteoFileName == null)
                return;
            m_SelectedMeteoFileName = meteoFileName;
            SetCountryAndLocation();
            // Unlike Initialize, this path refreshes the view but never calls the notify callback.
            m_ControlModel.OnRefreshView.Execute(null);
        }

        public void Initialize()
        {
            // Countries must be loaded before SetCountryAndLocation, because it looks up the
            // file's country in m_Countries.
            SetCountries();
            SetCountryAndLocation();
            // Guid.Empty means no location was matched, so the callback is not called.
            if (m_ControlModel.SelectedLoactionId != Guid.Empty)
                NotifyOnChanged();
            // The commands are set before the view receives the model, so the view's Initialize
            // already sees them.
            m_ControlModel.OnCountryChanged = new DelegateCommand(OnSelectedCountryChanged);
            m_ControlModel.OnShowExtendedSelection = new DelegateCommand(OnShowExtendedSelection);
            m_ControlModel.OnLocationChanged = new DelegateCommand(() =>
                {
                    NotifyOnChanged();
                }
            );
            m_View.ViewModel = m_ControlModel;
            m_View.Initialize();
        }

        private void SetCountryAndLocation()
        {
            if (File.Exists(m_SelectedMeteoFileName))
            {
                var wbvFile = WbvFileReader.GetFileContent(m_SelectedMeteoFileName);
                var locationName = wbvFile.Header.Name;
                var selectedCountryWMO3 = wbvFile.Header.Country;
                // FirstOrDefault on a dictionary yields a default pair whose Value is null, so
                // selectedId is the matching Country or null.
                var selectedId = m_Countries.FirstOrDefault(x => x.Value.wmo3.Equals(selectedCountryWMO3)).Value;
                // A file whose country is not listed leaves the selection as it is.
                if (selectedId == null)
                    return;
                m_ControlModel.SelectedCountryId = selectedId.ID;
                // Loading the locations first selects the first entry. The next line then
                // overrides it by name, and an unmatched name yields the default Key Guid.Empty.
                GetAndSetLocationsForSelectedCountry();
                m_ControlModel.SelectedLoactionId = m_Locations.FirstOrDefault(x => x.Value.Name.Equals(locationName)).Key;
            }
        }

        private void OnSelectedCountryChanged()
        {
            GetAndSetLocationsForSelectedCountry();

            if (m_ControlModel.SelectedLoactionId != Guid.Empty)
            {
                NotifyOnChanged();
            }
        }

        private void GetAndSetLocationsForSelectedCountry() 
        {
            m_Locations.Clear();
            // SelectedCountryId must be a key of m_Countries, because the indexer needs it to get
            // the country's wmo3.
            m_Locations = m_MeteoSynApi.GetLocationNamesForCountry(m_Countries[m_ControlModel.SelectedCountryId].wmo3).ToDictionary(a => a.ID, a => a);
            m_ControlModel.Locations.Clear();
            foreach (var item in m_Locations)
            {
                m_ControlModel.Locations.Add(item.Key, item.Value.Name);
            }

            if (m_ControlModel.Locations.Count == 0)
            {
                // An empty list clears the selection, so the Guid.Empty checks in callers skip
                // notifying.
                m_ControlModel.SelectedLoactionId = Guid.Empty;
                return;
            }

            var selected = m_ControlModel.Locations.FirstOrDefault();
            // If the first entry's name is null, the previous selection id stays unchanged.
            if (selected.Value == null)
                return;

            m_ControlModel.SelectedLoactionId = selected.Key;
        }

        private void NotifyOnChanged()
        {
            if (m_NotifyOnChanging == null)
                return;

            // Only the ID is filled in, and the API resolves the complete Location from it.
            var location = m_MeteoSynApi.GetLocation(new LocationName { ID = m_ControlModel.SelectedLoactionId });
            m_NotifyOnChanging(location);
        }

        private void OnShowExtendedSelection()
        {
            if (m_OnOnShowExtendedSelection == null)
                return;

            m_OnOnShowExtendedSelection();
            // The country list is re-read after the callback returns. The locations and the
            // current selection are left as they are.
            SetCountries();
        }

        private Sortlanguage GetLanguage()
        {
            // This maps the UI culture's two-letter code to a Sortlanguage. At most one branch
            // matches, and any other code, for example "nl", keeps eng. For example, "de" becomes
            // "DE" and gives deu.
            string shortLanguage = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
            var retValue = Sortlanguage.eng;
            if (shortLanguage.ToUpper().Equals("DE"))
            {
                retValue = Sortlanguage.deu;
            }
            if (shortLanguage.ToUpper().Equals("FR"))
            {
                retValue = Sortlanguage.fra;
            }
            if (shortLanguage.ToUpper().Equals("IT"))
            {
                retValue = Sortlanguage.ita;
            }
            if (shortLanguage.ToUpper().Equals("ES"))
            {
                retValue = Sortlanguage.esp;
            }
            if (shortLanguage.ToUpper().Equals("PT"))
            {
                retValue = Sortlanguage.ptg;
            }
            if (shortLanguage.ToUpper().Equals("RU"))
            {
                retValue = Sortlanguage.rus;
            }
            return retValue;
        }

        private string GetCountryName(Country country)
        { 
            // This uses the same culture test as GetLanguage but picks a localized country name.
            // This mapping has a PL case and no PT case, so "pt" falls back to the eng name here.
            string shortLanguage = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
            var retValue = country.eng;
            if (shortLanguage.ToUpper().Equals("DE"))
            {
                retValue = country.deu;
            }
            if (shortLanguage.ToUpper().Equals("ES"))
            {
                retValue = country.esp;
            }
            if (shortLanguage.ToUpper().Equals("FR"))
            {
                retValue = country.fra;
            }
            if (shortLanguage.ToUpper().Equals("IT"))
            {
                retValue = country.ita;
            }
            if (shortLanguage.ToUpper().Equals("PL"))
            {
                retValue = country.pol;
            }
            if (shortLanguage.ToUpper().Equals("RU"))
            {
                retValue = country.rus;
            }
            return retValue;
        }

        private void SetCountries()
        {
            // The country list is sorted by the language from GetLanguage. The model's Countries
            // list is rebuilt with names from GetCountryName.
            m_Countries = m_MeteoSynApi.GetAllCountries(GetLanguage()).ToDictionary(a => a.ID, a => a);
            m_ControlModel.Countries.Clear();
            foreach(var item in m_Countries){
                m_ControlModel.Countries.Add(item.Key, this.GetCountryName(item.Value));
            }

        }
    }
}
