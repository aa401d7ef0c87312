/*
 * Drives the interpolation screen: it searches places by city name or postal code, marks the hits
 * on the map, lets the user pick one or enter values by hand, and then builds a WBV file for that
 * location. Searches and web service calls run as background tasks and are awaited; each result is
 * then handled by the awaiting method, which updates markers, notices and the busy image. Creation
 * runs CreateWbv, then CreateWbvInBackgroundAsync, then WbvCreated. The background step records
 * failure in _errorOccurred, and WbvCreated reads and resets it. Both kinds of search fill
 * _foundLocations, which SelectedLocation reads.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using QuareTix.MeteoSynModul.Properties;
using log4net;
using Newtonsoft.Json;

namespace QuareTix.MeteoSynModul
{
  public class InterpolationPresenter : LocationPresenterBase, IPresenter
  {
    public static ILog log = LogManager.GetLogger(typeof (InterpolationPresenter));
    private readonly SplashForm _splash = new SplashForm();
    private readonly DataImportView _dataImportView = new DataImportView();
    private readonly IGeoWebServices _geoservice;
    private readonly IMapApi _mapApi;
    private readonly InterpolationView _view;
    private readonly IWbvCreator _wbvCreator;
    private readonly WbvLocationModel _wbvLocationModel;
    private readonly WebHelper webHelper;
    /// <summary>
    /// Set by either failure path in CreateWbvInBackgroundAsync and cleared by NoErrorOcurred, so
    /// each creation run starts from false.
    /// </summary>
    private bool _errorOccurred;
    private Country _country;
    private IDataImportPresenter _dataImportPresenter;
    private IList<Location> _foundLocations;
    /// <summary>
    /// Location read back from the header of the last created WBV file; WbvCreated takes its
    /// country from here.
    /// </summary>
    private Location _newLocation;
    private CreateView _parent;
    private Location _postalCodeSearchResult;

    public CultureInfo CultureInfo { get; set; }
    public string Lang { get; set; }

    public InterpolationPresenter(InterpolationView view, IMapApi mapApi, ICountryModel countryModel, WbvLocationModel wbvLocationModel, ICitiesModel citiesModel, IMeteoSynApi meteoSynApi, WebHelper _webHelper, IWbvCreator wbvCreator, IGeoWebServices geoservice) : base(countryModel,citiesModel,meteoSynApi)
    {

      _mapApi = mapApi;
      _wbvLocationModel = wbvLocationModel;
      webHelper = _webHelper;
      _wbvCreator = wbvCreator;
      _geoservice = geoservice;
      _view = view;
      _view.AttachPresenter(this);

      // Builds MapUrl, then the UI language, then "/new/"; with MapUrl "X/" and a German UI
      // culture this gives "X/de/new/".
      var browserUri = string.Format("{0}{1}{2}",Settings.Default.MapUrl,Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName,"/new/");
      _view.SetBrowserUri(browserUri);
      _view.SetCountries(countryModel.AllCountries);
    }

  
    /// <summary>
    /// Clears the notice and markers first, so stale results never stay visible while a new search
    /// runs; offline or too-short input only hides the busy image.
    /// </summary>
    public async void CitySearch(Country country, string text)
    {
      DomainEvents.Raise(new Notice() { Message = string.Empty });
      _mapApi.RemoveAllMarker();

      if (AreWeOnline())
      {
        // Input of one character, e.g. "Z", skips the search entirely.
        if (text.Length > 1)
        {
          _foundLocations = await SearchCityAsync(country, text);
          CitysearchSuccess();
        }
        else
          _view.HideBusyImage();
      }
      else
      {
        _view.HideBusyImage();
      }
    }

   
    public void CloseParent()
    {
      _parent.Close();
    }

    public void CountrySelected()
    {
      if (_country != null)
      {
        _view.SetSelectedCountry(_country.wmo3);
        SetBoundingForSelectedCountry();
      }
    }

    /// <summary>
    /// Stores the country and fits the map to its bounds; a null country leaves both the stored
    /// country and the map unchanged.
    /// </summary>
    public void CountrySelected(Country country)
    {
      if (country == null) return;

      _country = country;
      Bounding bounding = CountryModel.GetBounding(_country.wmo2);
      _mapApi.SetBounds(bounding);

     
    }

    /// <summary>
    /// Takes the hand-entered monthly values and gives them the name, state and postal code of loc;
    /// if the import presenter returns null, nothing is created.
    /// </summary>
    public void CreateWbvFromDataImportValues(Location loc)
    {
      LocationWithMonthlyValues locationWithMonthlyValues = _dataImportPresenter.GetDataImportValues();
      if (locationWithMonthlyValues == null) return;
     
      locationWithMonthlyValues.location.State=loc.State;
      locationWithMonthlyValues.location.Name=loc.Name;
      locationWithMonthlyValues.location.PCode=loc.PCode;
      CreateWbv(locationWithMonthlyValues);
    }

    public void CreateWbv(Location loc)
    {
      var locationWithMonthlyValues = new LocationWithMonthlyValues { location = loc };
      CreateWbv(locationWithMonthlyValues);
    }


    public ICollection<Country> GetListOfCountries()
    {

      return CountryModel.AllCountries;
    }

    public void HideView(object s, EventArgs e)
    {

    }

    public void NewMapLocation(String newloc)
    {
      // The map sends the clicked point as JSON; its country code is looked up by the geo service,
      // and if that lookup throws, the country from the JSON is kept and the error is only logged.
      Location loc = JsonConvert.DeserializeObject<Location>(newloc);
      
      try
      {
        var isoccode = _geoservice.GetCountryCode(loc);
        if (isoccode != string.Empty)
          loc.Country = CountryModel.Iso2ToIso3(isoccode);
      }
      catch (Exception ex)
      {
          log.Info("getcountry code failed",ex);
          
      }
      // A fresh ID keeps the new point distinct from any earlier search result.
      loc.ID = Guid.NewGuid();
      _view.SetLocation(loc);
      _view.SetSelectedCountry(loc.Country);
    }

    /// <summary>
    /// The _country parameter hides the field, so this search never changes the stored country;
    /// unlike CitySearch it does not check the map server first.
    /// </summary>
    public async void PostalCodeSearch(Country _country, string text)
    {
      var message = new Notice() { Message = string.Empty };
      DomainEvents.Raise(message);

      _mapApi.RemoveAllMarker();
      if (text.Length > 1)
      {
        _postalCodeSearchResult = await SearchLocationAsync(_country, text);
        SearchSuccess();
      }
      else
        _view.HideBusyImage();
    }


    /// <summary>
    /// Matches the ID sent by the map against every found location; if any match, the country and
    /// view are set and true is returned.
    /// </summary>
    public bool SelectedLocation(string id)
    {
      var foundLocation = false;
      foreach (Location loc in _foundLocations)
      {
        // The ID is wrapped in braces before parsing, so "abc…" becomes "{abc…}"; text that is not
        // a GUID makes the Guid constructor throw.
        if (loc.ID.Equals(new Guid("{" + id + "}")))
        {
          SetSelectedCountry(CountryModel.Iso2ToIso3(loc.Country));
          _view.SetLocation(loc);
          foundLocation = true;
        }
      }
      return foundLocation;
    }

    public void SetParent(TabPage parent)
    {
     
      
      _view.Parent = parent;
      
    }

    public void SetParent(CreateView parent)
    {
      _parent = parent;
      _view.Parent = parent;
    }

    public void SetParentWidth(int width)
    {
      _parent.setWidth(width);
    }

    public void SetTextInPopup(string text)
    {
      _mapApi.SetTextInPopup(text);
    }

    public void SetToContryHolder()
    {
      _country = CountryModel.SelectedCountryHolder;
    }

    /// <summary>
    /// Opens the manual data entry for a location, marking its source with the station resource
    /// text, and wires OK to creation and Cancel to hiding the entry view.
    /// </summary>
    public void ShowDataInput(Location location)
    {
      try
      {
        location.DSource = Resources.InterpolationPresenter_ShowDataInput_Station;
        var locationWithMonthlyValues = new LocationWithMonthlyValues
                                          {
                                            location = location
                                          };

        _dataImportPresenter = new DataImportPresenter(_dataImportView,locationWithMonthlyValues);
        _dataImportPresenter.InputOkClick += DataInputOkClick;
        _dataImportPresenter.InputCancelClick += DataImportCancelClick;
        _view.AttachDataImportView(_dataImportView);
        // Widens the parent so the attached data import view fits.
        _parent.Width = 630;
      }
      catch (Exception e)
      {
        log.Debug(e);
        log.Debug(e.Message);
      }
    }

    public void ShowView()
    {
      if(_dataImportView != null)
      _dataImportView.Visible = false;
      _view.ClearMessageContainer();
      _view.RefreshMapBrowser();
      // The result is ignored; the call is made for its side effect of switching the view online
      // or offline.
      AreWeOnline();
      _view.ConfigGui();
      _view.Visible = true;
    }

    private bool AreWeOnline()
    {
      if (! webHelper.MapServerIsReachable())
      {
        _view.SetOffLine();
        return false;
      }

      _view.SetOnline();
      return true;
    }

    private void CitysearchSuccess()
    {
      if (_foundLocations != null && _foundLocations.Count > 0)
      {
        // Each marker call returns the map API, so markers are cleared, set for all hits and then
        // the map is centred in one chain.
        _mapApi.RemoveAllMarker().SetMarkerFor(_foundLocations).CenterMap();
        _view.SearchSuccess();
      }
      else
      {
        var message = new Notice() { Message = Resources.RS_NothingFound };
        DomainEvents.Raise(message);
      }

      _view.HideBusyImage();
    }

    

    private void DataImportCancelClick()
    {
      _dataImportView.Hide();
    }

    private void DataInputOkClick(LocationWithMonthlyValues locationwithmonthlyvalues)
    {
      CreateWbv(locationwithmonthlyvalues);
    }

    private void SearchCity(Country country, String text)
    {
      if(Thread.CurrentThread.Name == null)Thread.CurrentThread.Name = "SearchCity";
      
      CitySearcher citySearch = new CitySearcher();
      _foundLocations = citySearch.SearchLocationFor(country.wmo2, text);
    }

    async Task<IList<Location>> SearchCityAsync(Country country, String text)
    {
      if (Thread.CurrentThread.Name == null) Thread.CurrentThread.Name = "SearchCity";

      CitySearcher citySearch = new CitySearcher();
      // The city lookup runs as a background task so the awaiting UI method is not blocked.
      var foundLocations = await TaskEx.Run(() => citySearch.SearchLocationFor(country.wmo2, text));
      return foundLocations;
    }

    private void SearchLocation(Country _country, String text)
    {
      _mapApi.RemoveAllMarker();
      if (Thread.CurrentThread.Name == null) Thread.CurrentThread.Name = "SearchLocation";

      PostalCodeSearch pcs = new PostalCodeSearch();
      _postalCodeSearchResult=pcs.SearchLocationFor(_country.wmo2,text);
    }

    async Task<Location> SearchLocationAsync(Country _country, String text)
    {
      _mapApi.RemoveAllMarker();
      if (Thread.CurrentThread.Name == null) Thread.CurrentThread.Name = "SearchLocation";

      PostalCodeSearch pcs = new PostalCodeSearch();
      var loc = await TaskEx.Run(() => pcs.SearchLocationFor(_country.wmo2, text));
      return loc;
    }

    private void SearchSuccess()
    {
      if (_postalCodeSearchResult != null)
      {
        // A new ID is needed because SelectedLocation finds map selections by ID; wrapping the
        // single hit in a list lets both searches share that path.
        _postalCodeSearchResult.ID = Guid.NewGuid();
        _foundLocations = new List<Location>() {_postalCodeSearchResult};
        _mapApi.RemoveAllMarker().SetMarkerFor(_foundLocations).CenterMap();
      }
      else
      {
        var message = new Notice() { Message = Resources.RS_ZipNotFound };
        DomainEvents.Raise(message);
      }

      _view.HideBusyImage();
    }

    private void SetBoundingForSelectedCountry()
    {
      Bounding bounding = CountryModel.GetBounding(_country.wmo2);
      _mapApi.SetBounds(bounding);
    }

    /// <summary>
    /// Builds a Country holding only the three-letter code and its two-letter match; other fields
    /// stay unset.
    /// </summary>
    private void SetSelectedCountry(string country)
    {
      var tmpCountry = new Country {wmo3 = country};
      tmpCountry.wmo2 = CountryModel.Iso3ToIso2(tmpCountry.wmo3);
      _country = tmpCountry;
    }

    /// <summary>
    /// Falls back to the "en" culture when none was set, shows the splash on top, and calls
    /// WbvCreated only after the background work has finished.
    /// </summary>
    private async void CreateWbv(LocationWithMonthlyValues locationWithMonthlyValues)
    {
      DomainEvents.Raise<Notice>(new Notice { Message = string.Empty });
      if (CultureInfo == null)
      {
        CultureInfo = new CultureInfo("en");
      }
      log.Debug(CultureInfo);
      _splash.TopMost = true;
      _splash.Show();
      // Created here, so progress reports made later reach SplashProgressChanged through the
      // SynchronizationContext captured now.
      var progress = new Progress<ProgressBarMessage>();
      progress.ProgressChanged += SplashProgressChanged;
      await CreateWbvInBackgroundAsync(locationWithMonthlyValues, CultureInfo, progress);
      WbvCreated();
    }

    private  void SplashProgressChanged(object sender, ProgressBarMessage value)
    {
      _splash.ProgressChanged(value.Count,value.Text);
    }
    private async Task CreateWbvInBackgroundAsync(LocationWithMonthlyValues loc, CultureInfo culture,IProgress<ProgressBarMessage> progress)
      {
        log.Debug("create wbv in background");
        

        try
        {
          // The code before the first await runs on the calling thread, so this sets that thread's
          // UI culture and thread name.
          Thread.CurrentThread.CurrentUICulture = culture;
        }catch(Exception e)
        {
          log.Debug(e);
        }
        log.Debug(culture);
        

        if(Thread.CurrentThread.Name == null)Thread.CurrentThread.Name = "CreateWbvInBackground";
        log.Debug(Thread.CurrentThread.Name);

        progress.Report(new ProgressBarMessage() { Count=20,Text=Resources.InterpolationPresenter_CreateWbvInBackground_Calling_Webservice });
        Func<double> WbvAlt = () => _geoservice.GetAltitude(loc.location);
        Func<double> WbvTZ = () => _geoservice.GetTimeZone(loc.location);

        // Altitude and time zone are requested at the same time, so the wait lasts about as long
        // as the slower call.
        var wbvAlt = TaskEx.Run(WbvAlt);
        var wbvTZ = TaskEx.Run(WbvTZ);

        // Waits without blocking until both web service calls finish. A failure in either one is
        // reported in the same way as a failed creation below.
        try
        {
          await TaskEx.WhenAll(wbvAlt, wbvTZ);
        }
        catch (Exception e)
        {
          _errorOccurred = true;
          log.Error("CreateWbvInBackground failed", e);
          DomainEvents.Raise(new Notice { Message = Resources.InterpolationPresenter_CreateWbvInBackground_Klimadaten_konnten_nicht_erzeugt_werden_ });
          return;
        }

        // Reading Result is safe here because WhenAll completed without throwing, so both tasks
        // have finished.
        loc.location.TZone = wbvTZ.Result;
        loc.location.Alt = wbvAlt.Result;

        log.Debug("altitude = " + loc.location.Alt);
        log.Debug("timezone=" + loc.location.TZone);

        // Any altitude below -450 is logged with its coordinates and replaced by 100 before
        // creation.
        if (loc.location.Alt < -450)
        {
          log.Error(loc.location.Alt + " for Lat :" + loc.location.Lat + " Lon :" + loc.location.Lon);
          loc.location.Alt = 100;
        }

        // Two-letter codes, e.g. "CH", are turned into three-letter codes; longer codes pass
        // through unchanged.
        if (loc.location.Country.Length == 2)
        {

          loc.location.Country = CountryModel.Iso2ToIso3(loc.location.Country);
        }

        log.Debug(loc.location.Country);
        
        progress.Report(new ProgressBarMessage() { Count =60,Text=Resources.InterpolationPresenter_CreateWbvInBackground_Creating_WBV});

        try
        {
          log.Debug("resolve wbvreator");
          string path = string.Empty;
          Task<string> wbvTask;
          // Sources whose text contains the checked marker get only the location; all others, such
          // as station input, pass the full record with monthly values.
          if(loc.location.DSource.Contains("Meteonorm"))
            wbvTask = TaskEx.Run(() => _wbvCreator.CreateWbv(loc.location));
          else
            wbvTask = TaskEx.Run(() => _wbvCreator.CreateWbv(loc));
          path = await wbvTask;

          // An empty path counts as failure and goes to the catch below, which flags the error and
          // raises the notice.
          if (string.IsNullOrEmpty(path))
          {
            throw new Exception();
            
          }
         
          progress.Report(new ProgressBarMessage() { Count = 80, Text = Resources.InterpolationPresenter_CreateWbvInBackground_Moving_WBV });
        
          // Imports the file, then reads its header to build _newLocation and stores the country
          // for the next screen.
          _wbvLocationModel.ImportWbv(path);
          var header = Common.WbvHeaderReader.GetHeader(path);

          _newLocation = WbvLocationMapper.WbvToLocation(header);
          _newLocation.FileName = path;

          CountryModel.SetSelectedCountryHolder(loc.location.Country);
        }
        catch (Exception e)
        {
          _errorOccurred = true;
          log.Error("CreateWbvInBackground failed", e); 
          DomainEvents.Raise(new Notice { Message = Resources.InterpolationPresenter_CreateWbvInBackground_Klimadaten_konnten_nicht_erzeugt_werden_ });
         
        }
      }

    /// <summary>
    /// Returns the inverse of the flag and resets it; after a failed run it returns false once and
    /// true on the next call.
    /// </summary>
    private bool NoErrorOcurred()
      {
        bool noErrorOccurred = !_errorOccurred;
        _errorOccurred = false;
        return noErrorOccurred;
      }

    private void ProgressChanged(object sender, ProgressChangedEventArgs e)
    {
      var message = e.UserState as string;
      _splash.ProgressChanged(e.ProgressPercentage, message);
    }

    /// <summary>
    /// On success, picks the new location's country, announces the change, and closes the screen;
    /// after a failure it only re-enables the buttons so the user can retry.
    /// </summary>
    private void WbvCreated()
    {
     
      _splash.Visible = false;
    
      
        if (NoErrorOcurred())
        {
          if(_newLocation != null){
          string country = _newLocation.Country;
         
          SetSelectedCountry(country);
          DomainEvents.Raise(new CountryIsUpdated { CountryCode = CityModel.SelectedLocationHolder.Country });
          
          _view.Visible = false;
          CloseParent();
          }
        }
        else
        {
          _view.EnableButtons();
        }

    }
  }
}
