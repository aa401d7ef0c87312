namespace QuareTix.PV.Main.Project
{
  using System;
  using System.Collections;
  using System.Collections.Generic;
  using System.ComponentModel;
  using System.Globalization;
  using System.Linq;
  using System.ServiceModel;

  /// <summary>
  /// Webservice client for geonames:
  /// http://www.geonames.org/export/ws-overview.html
  /// </summary>
  public class GeoNamesClient : ClientBase<IGeoNamesClient>, IGeoNamesClient
  {
    /// <summary>
    /// The binding is static, so every client instance shares the same settings; the address is
    /// ServiceUri when the client is made.
    /// </summary>
    private static readonly WebHttpBinding endpointBinding = null;
    private static readonly NumberFormatInfo groupNameFormatInfo = null;
    private string lastMessage;

    public string LastErrorMessage { get { return this.lastMessage; } }

    /// <summary>
    /// Base address of the service (the operation's UriTemplate is relative to it): the appSetting
    /// "GeoNamesUrl", by default http://api.geonames.org/.
    /// </summary>
    public static Uri ServiceUri { get; set; } = new Uri(System.Configuration.ConfigurationManager.AppSettings["GeoNamesUrl"] ?? @"http://api.geonames.org/");

    public GeoNamesClient()
      : base(endpointBinding, new EndpointAddress(ServiceUri))
    {
      this.Endpoint.Behaviors.Add(new System.ServiceModel.Description.WebHttpBehavior());
    }

    static GeoNamesClient()
    {
      // WebHttpBinding erzeugen
      endpointBinding = new WebHttpBinding();
      // Responses larger than 131072 bytes (128 KiB) make WCF fail the call with a quota
      // exception, so raising MaxRows a lot may need a larger limit.
      endpointBinding.MaxReceivedMessageSize = 131072;

      // Fuer NamedGroup im json Format
      groupNameFormatInfo = new NumberFormatInfo();

      // Redefine as GroupSeperator :-)
      groupNameFormatInfo.NumberGroupSeparator = "\uFFFF";
    }

    /// <summary>
    /// This explicit interface member passes the raw arguments straight to the channel, while the
    /// public overload takes a criteria object instead.
    /// </summary>
    GeoPostalCodeListResponse IGeoNamesClient.SearchPostalCodes(string postalCode, string postalCodeStartsWith, string placeName, string placeNameStartsWith, string country, string countryBias, GeoStyle style, int maxRows)
    {
      return this.Channel.SearchPostalCodes(postalCode, postalCodeStartsWith, placeName, placeNameStartsWith, country, countryBias, style, maxRows);
    }

    public event EventHandler PostalCodeSearchCompleted;

    /// <summary>
    /// Gets a list of geographical locations by postal code.
    /// http://www.geonames.org/export/geonames-search.html
    /// </summary>
    /// <param name="criteria">postal code search criteria</param>
    /// <returns>List of <see cref="GeoPostalCode"/>.</returns>
    public GeoPostalCodeListResponse SearchPostalCodes(GeoPostalCodeSearchCriteria criteria)
    {
      // A null criteria is rejected here, before any request is sent.
      if (criteria == null)
        throw new ArgumentNullException("criteria");

      // Every criteria value is sent as it is, and the service decides how to handle empty or null
      // strings.
      return this.Channel.SearchPostalCodes(criteria.PostalCode, criteria.PostalCodeStartsWith, criteria.PlaceName, criteria.PlaceNameStartsWith, criteria.Country, criteria.CountryBias, criteria.Style, criteria.MaxRows);
    }
  }

  /// <summary>
  /// Postal code details.
  /// </summary>
  [System.Runtime.Serialization.DataContract]
  public class GeoPostalCode
  {
    /// <summary>
    /// Postal code.
    /// </summary>
    /// <remarks>since v1</remarks>
    [System.Runtime.Serialization.DataMember(Name = "postalcode")]
    private string postalCode1;

    /// <summary>
    /// Postal code.
    /// </summary>
    /// <remarks>since v2</remarks>
    [System.Runtime.Serialization.DataMember(Name = "postalCode")]
    private string postalCode2;

    /// <summary>
    /// Place name.
    /// </summary>
    /// <remarks>since v1</remarks>
    [System.Runtime.Serialization.DataMember(Name = "placename")]
    private string placeName1;

    /// <summary>
    /// Place name.
    /// </summary>
    /// <remarks>since v2</remarks>
    [System.Runtime.Serialization.DataMember(Name = "placeName")]
    private string placeName2;

    /// <summary>
    /// Country code.
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "countryCode")]
    private string countryCode;

    /// <summary>
    /// Latitude.
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "lat")]
    private double latitude;

    /// <summary>
    /// Longitude.
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "lng")]
    private double longitude;

    /// <summary>
    /// Admin code 1
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminCode1")]
    private string adminCode1;

    /// <summary>
    /// Admin name 1
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminName1")]
    private string adminName1;

    /// <summary>
    /// Admin code 2
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminCode2")]
    private string adminCode2;

    /// <summary>
    /// Admin name 2
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminName2")]
    private string adminName2;

    /// <summary>
    /// Admin code 3
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminCode3")]
    private string adminCode3;

    /// <summary>
    /// Admin name 3
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminName3")]
    private string adminName3;

    /// <summary>
    /// Admin code 4
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminCode4")]
    private string adminCode4;

    /// <summary>
    /// Admin name 4
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "adminName4")]
    private string adminName4;

    /// <summary>
    /// Distance to geographical data, only available if placename is passed.
    /// </summary>
    [System.Runtime.Serialization.DataMember(Name = "distance")]
    private double distance;

    /// <summary>
    /// Gets the postal code regardless of API version.
    /// </summary>
    public string PostalCode { get { return this.postalCode1 ?? this.postalCode2; } }

    /// <summary>
    /// Gets the place name regardless of API version.
    /// </summary>
    public string PlaceName { get { return this.placeName1 ?? this.placeName2; } }

    /// <summary>
    /// Gets the country code.
    /// </summary>
    public string CountryCode { get { return this.countryCode; } }

    /// <summary>
    /// Gets the latitude.
    /// </summary>
    public double Latitude { get { return this.latitude; } }

    /// <summary>
    /// Gets the longitude.
    /// </summary>
    public double Longitude { get { return this.longitude; } }

    /// <summary>
    /// Gets the Admin code 1
    /// </summary>
    public string AdminCode1 { get { return this.adminCode1; } }

    /// <summary>
    /// Gets the Admin name 1
    /// </summary>
    public string AdminName1 { get { return this.adminName1; } }

    /// <summary>
    /// Gets the Admin code 2
    /// </summary>
    public string AdminCode2 { get { return this.adminCode2; } }

    /// <summary>
    /// Gets the Admin name 2
    /// </summary>
    public string AdminName2 { get { return this.adminName2; } }

    /// <summary>
    /// Gets the Admin code 3
    /// </summary>
    public string AdminCode3 { get { return this.adminCode3; } }

    /// <summary>
    /// Gets the Admin name 3
    /// </summary>
    public string AdminName3 { get { return this.adminName3; } }

    /// <summary>
    /// Gets the Admin code 4
    /// </summary>
    public string AdminCode4 { get { return this.adminCode4; } }

    /// <summary>
    /// Gets the Admin name 4
    /// </summary>
    public string AdminName4 { get { return this.adminName4; } }

    /// <summary>
    /// Gets the distance to geographical data, only available if placename is passed.
    /// </summary>
    public double Distance { get { return this.distance; } }
  }

  /// <summary>
  /// List of <see cref="GeoPostalCode"/> instances.
  /// </summary>
  [System.Runtime.Serialization.DataContract]
  public class GeoPostalCodeListResponse : IEnumerable<GeoPostalCode>
  {
    /// <summary>
    /// Postal codes listing
    /// </summary>
    /// <remarks>since v1</remarks>
    [System.Runtime.Serialization.DataMember(Name = "postalcodes")]
    private List<GeoPostalCode> postalCodes1;

    /// <summary>
    /// Postal codes listing
    /// </summary>
    /// <remarks>since v2</remarks>
    [System.Runtime.Serialization.DataMember(Name = "postalCodes")]
    private List<GeoPostalCode> postalCodes2;

    /// <summary>
    /// The service has used both "postalcodes" and "postalCodes" as names. The older list wins when
    /// both are present, and the result is null when neither is.
    /// </summary>
    public List<GeoPostalCode> PostalCodes
    {
      get
      {
         return this.postalCodes1 ?? this.postalCodes2;
      }
    }

    /// <summary>
    /// Returns an enumerator that iterates through the collection.
    /// </summary>
    /// <returns>A <see cref="IEnumerator{GeoPostalCode}"/> that can be used to iterate through the collection.</returns>
    public IEnumerator<GeoPostalCode> GetEnumerator()
    {
      // If the response has no list, enumeration yields nothing rather than throwing.
      if (this.PostalCodes != null)
        return this.PostalCodes.GetEnumerator();

      return Enumerable.Empty<GeoPostalCode>().GetEnumerator();
    }

    /// <summary>
    /// Returns an enumerator that iterates through a collection.
    /// </summary>
    /// <returns>An IEnumerator object that can be used to iterate through the collection.</returns>
    IEnumerator IEnumerable.GetEnumerator()
    {
      return this.GetEnumerator();
    }
  }

  /// <summary>
  /// Search criteria passed to the geonames postal code search service.
  /// </summary>
  public class GeoPostalCodeSearchCriteria
  {
    /// <summary>
    /// Max rows returned
    /// </summary>
    private int maxRows = 10;

    /// <summary>
    /// Response structure
    /// </summary>
    private GeoStyle style = GeoStyle.Full;

    /// <summary>
    /// Gets or sets the postal code.
    /// </summary>
    public string PostalCode { get; set; }

    /// <summary>
    /// Gets or sets the postal code starts with.
    /// </summary>
    public string PostalCodeStartsWith { get; set; }

    /// <summary>
    /// Gets or sets the place name.
    /// </summary>
    public string PlaceName { get; set; }

    /// <summary>
    /// Gets or sets the place name starts with.
    /// </summary>
    public string PlaceNameStartsWith { get; set; }

    /// <summary>
    /// Gets or sets the country.
    /// </summary>
    public string Country { get; set; }

    /// <summary>
    /// Gets or sets the country bias.
    /// </summary>
    public string CountryBias { get; set; }

    /// <summary>
    /// Gets or sets the max rows.
    /// </summary>
    public int MaxRows
    {
      // The default is 10. No range check is done, and the value is passed to the service
      // unchanged.
      get { return this.maxRows; }
      set { this.maxRows = value; }
    }

    /// <summary>
    /// Gets or sets the response style.
    /// </summary>
    public GeoStyle Style
    {
      get { return this.style; }
      set
      {
        // This rejects any integer cast to GeoStyle that is not a named member of the enum.
        if (!Enum.IsDefined(typeof(GeoStyle), value))
          throw new ArgumentException("Invalid enum value");
        this.style = value;
      }
    }
  }

  /// <summary>
  /// Class to verwalte progress bar
  /// </summary>
  public class ProgressPresenter
  {
    private readonly IProgressView ansicht;
    private BackgroundWorker backgroundWorker;
    private BackgroundProcess backgroundProcess;
    private object input;
    private object output;
    private Exception error;
    #region Initialization and Configuration

    public ProgressPresenter(IProgressView view)
    {
      this.ansicht = view;
      this.InitializeBackgroundWorker();
    }
    #endregion

    #region User Command Event-Handling Methods

    public void Activate()
    {
      // The worker must start before ShowDialog, because ShowDialog blocks until the completed
      // handler closes the view. Calling Activate again while the worker is busy makes
      // RunWorkerAsync throw InvalidOperationException.
      this.error = null;
      this.backgroundWorker.RunWorkerAsync();
      this.ansicht.ShowDialog();
      if (this.error != null)
        System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(this.error).Throw();
    }

    #endregion

    #region Event-Handling Methods

    private void OnBackgroundWorkerRunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
    {
      // The dialog closes on success, failure and cancellation alike. An exception from the
      // process is kept and rethrown by Activate once the dialog has closed.
      this.error = e.Error;
      this.ansicht.Close();
    }
    #endregion

    #region Utility Methods: BackgroundWorker Events
    private void InitializeBackgroundWorker()
    {
      // The worker is created once per presenter, so each presenter runs one job at a time.
      this.backgroundWorker = new BackgroundWorker();
      this.backgroundWorker.WorkerReportsProgress = true;
      this.backgroundWorker.WorkerSupportsCancellation = true;

      this.backgroundWorker.DoWork += new DoWorkEventHandler(this.OnBackgroundWorkerDoWork);

      this.backgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(this.OnBackgroundWorkerRunWorkerCompleted);
    }

    private void OnBackgroundWorkerDoWork(object sender, DoWorkEventArgs e)
    {
      // BackgroundProcess and Input must be set before Activate. This runs on a thread-pool
      // thread, so the process must not touch UI controls. A null BackgroundProcess ends up as an
      // error in e.Error.
      this.Output = this.BackgroundProcess.Invoke(this.Input);
    }
    #endregion

    #region Auto-Implemented Properties

    public BackgroundProcess BackgroundProcess
    {
      // The process and the input can be set from outside but read only inside the presenter.
      // Output is meaningful only after the dialog has closed.
      private get { return this.backgroundProcess; }
      set { this.backgroundProcess = value; }
    }

    public object Input
    {
      private get { return this.input; }
      set { this.input = value; }
    }

    public object Output
    {
      get { return this.output; }
      private set { this.output = value; }
    }
    #endregion
  }
}
