/*
 * A WinForms control for picking a location for a weather data run. The user picks a country,
 * searches by city or postal code, or clicks on an embedded map page, then edits name, state and
 * postal code and chooses between a Meteonorm run and a data-entry path. Nearly every action is
 * handed to the presenter, which calls back into the public methods here to fill the country list,
 * set locations and end the busy state. The map page is driven by script commands arriving on a
 * message bus, and each finished page load starts a 4-second one-shot timer that calls the
 * presenter's CountrySelected. AttachPresenter must run before any user event, because the
 * handlers use _presenter without a null check.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Threading;
using System.Windows.Forms;
using log4net;

namespace QuareTix.MeteoSynModul
{
  public class InterpolationView : UserControl
  {
    private DataImportView _dataImportView;
    public static ILog log = LogManager.GetLogger(typeof (InterpolationView));
    private InterpolationPresenter _presenter;
    /// <summary>
    /// Lets MapLoadCompleted call CountrySelected once. SetOnline sets it again, and
    /// MapLoadCompleted and Search clear it.
    /// </summary>
    private bool _listenToMapLoadCompleted = true;

    private IContainer components;
    private ComboBox cbCountries;
    private GroupBox groupBox5;
    private GroupBox groupBox3;
    private Button btnPlzSearch;
    private BindingSource CountriesBinding;
    private TextBox tbSearch;
    private GroupBox groupBox2;
    private TextBox tbSelectedLocation;
    private TextBox tbPCode;
    private TextBox tbState;
    private Label label4;
    private Label label3;
    private Label label1;
    private WebBrowser mapBrowser;
    private Label lbProgress;
    private NewProgressBar progressBar;
    private PictureBox waitImg;
    private Button btnCheckConnection;
    private System.Windows.Forms.Timer timer1;
    private Button btnHelp;
    private Button btnCancel;
    private Button btnOk;
    private RadioButton rbCitySearch;
    private RadioButton rbPlz;
    private TextBox MessageContainer;
    private GroupBox groupBox1;
    private RadioButton rbDatenEingabe;
    private RadioButton rbMeteonorm;
    /// <summary>
    /// Kept in a field because Dispose must unregister the same delegate instance that was
    /// registered.
    /// </summary>
    private readonly Action<Notice> _noticeReceiver;

    public InterpolationView()
    {
      InitializeComponent();

      MessageBus<Script>.Instance.MessageReceiver += ExeCuteScript;
      GuiConfigurator.Instance.ConfigureControls(this);
      mapBrowser.ObjectForScripting = this;

      _noticeReceiver = s => MessageNotifier(s.Message);
      DomainEvents.Register(_noticeReceiver);
    }

    /// <summary>
    /// The import view shares the map's area, placed 20 px above the map's top-left corner, and
    /// only one of the two is visible at a time.
    /// </summary>
    public void AttachDataImportView(DataImportView dataImportView)
    {
      _dataImportView = dataImportView;
      _dataImportView.Parent = this;
      var point = mapBrowser.Location;
      point.Y -= 20;
      _dataImportView.Location = point;
      mapBrowser.Visible = false;
    }

    public void AttachPresenter(InterpolationPresenter presenter)
    {
      _presenter = presenter;
    }

    public void ClearMessageContainer()
    {
      MessageContainer.Text = string.Empty;
    }

    /// <summary>
    /// Resets the form to its first state. The source radios stay disabled until a map click or a
    /// successful SelectedLocation enables them. If the parent is not at its maximum width,
    /// ResizeGui(false) widens it to 990.
    /// </summary>
    public void ConfigGui()
    {
      ClearTextFields();
      tbSearch.Text = string.Empty;
      btnOk.Enabled = false;
      DisableLocationFields();
      tbSelectedLocation.Text = string.Empty;
      tbPCode.Text = string.Empty;
      tbState.Text = string.Empty;
      _presenter.CultureInfo = Thread.CurrentThread.CurrentUICulture;
      rbDatenEingabe.Enabled = false;
      rbMeteonorm.Enabled = false;
      rbMeteonorm.Checked = true;
      if (Parent.Width != Parent.MaximumSize.Width)
      {
        ResizeGui(false);
      }
    }

    public void EnableButtons()
    {
      btnOk.Enabled = true;
    }

    public void HideBusyImage()
    {
      waitImg.Visible = false;
      cbCountries.Enabled = true;
      btnPlzSearch.Enabled = true;
      tbSearch.Enabled = true;
    }

    public void HideDataImportView()
    {
      _dataImportView.Visible = false;
      mapBrowser.Visible = true;
    }

    /// <summary>
    /// Returns early until a presenter is attached. After that it runs CountrySelected once per
    /// arming of the flag.
    /// </summary>
    public void MapLoadCompleted()
    {
      if (_presenter == null)
      {
        return;
      }
      if (!_listenToMapLoadCompleted)
      {
        return;
      }
      _presenter.CountrySelected();
      _listenToMapLoadCompleted = false;
    }

    public void NewMapLocationClicked(string newloc)
    {
      EnableLocationFields();
      _presenter.NewMapLocation(newloc);
      btnOk.Enabled = true;
      rbDatenEingabe.Enabled = true;
      rbMeteonorm.Enabled = true;
      tbSelectedLocation.Focus();
    }

    public void RefreshMapBrowser()
    {
      mapBrowser.Refresh();
    }

    public void SearchSuccess()
    {
      waitImg.Visible = false;
    }

    /// <summary>
    /// Enables OK and the source choice only when the presenter accepts the id.
    /// </summary>
    public void SelectedLocation(string id)
    {
      if (_presenter.SelectedLocation(id))
      {
        btnOk.Enabled = true;
        rbDatenEingabe.Enabled = true;
        rbMeteonorm.Enabled = true;
      }
    }

    public void SetBrowserUri(string url)
    {
      // new Uri throws UriFormatException for a malformed or relative string.
      var uri = new Uri(url);
      mapBrowser.Url = uri;
    }

    public void SetCountries(ICollection<Country> countries)
    {
      // Clears any sort left from the previous list, so it is not applied to the new data source.
      CountriesBinding.Sort = null;
      CountriesBinding.DataSource = countries;
      cbCountries.DataSource = CountriesBinding;
      cbCountries.ValueMember = "wmo3";
      cbCountries.DisplayMember = _presenter.GetDisplayMember();
      // A plain list has no sorting (the countries come sorted by the query); only a sortable list takes it.
      if (CountriesBinding.SupportsSorting)
        CountriesBinding.Sort = _presenter.GetDisplayMember();
    }

    public void SetLocation(Location location)
    {
      EnableLocationFields();
      tbSelectedLocation.Text = location.Name;
      tbSelectedLocation.Tag = location;
    }

    public void SetOffLine()
    {
      mapBrowser.Visible = false;
      btnCheckConnection.Visible = true;
    }

    public void SetOnline()
    {
      mapBrowser.Visible = true;
      btnCheckConnection.Visible = false;
      _listenToMapLoadCompleted = true;
      // Under the "local" toggle, the page is reloaded only when the wanted URL differs from the
      // current one, so calling this again does not reload the map.
      if (FeatureToggle.IsOn("local"))
      {
        var lang = Thread.CurrentThread.CurrentUICulture.TwoLetterISOLanguageName;
        var loc = string.Format("http://localhost:51871/map/new", lang);
        if (mapBrowser.Url == null || !loc.Equals(mapBrowser.Url.ToString()))
        {
          mapBrowser.Url = new Uri(loc);
          mapBrowser.Refresh();
        }
      }
    }

    public void SetPostalCodeSearchResult(IList<Location> foundLocations)
    {
      // Expects at least one result and uses only the first one; an empty list throws. tbState is
      // not filled here.
      Location location = foundLocations[0];
      EnableLocationFields();
      tbSelectedLocation.Text = location.Name;
      tbSelectedLocation.Tag = location;
      tbPCode.Text = location.PCode;
      btnOk.Enabled = true;
    }

    public void SetSelectedCountry(string selectedCountry)
    {
      if (!string.IsNullOrEmpty(selectedCountry))
      {
        // Matches against the "wmo3" value member set in SetCountries. A null or empty value keeps
        // the current selection.
        cbCountries.SelectedValue = selectedCountry;
      }
    }

    private void BtnCheckConnectionClick(object sender, EventArgs e)
    {
      _presenter.ShowView();
    }

    private void BtnPlzSearchClick(object sender, EventArgs e)
    {
      Search();
    }

    private void CitySearch()
    {
      ClearTextFields();
      ShowBusyImage();
      var country = (Country) cbCountries.SelectedItem;
      _presenter.CitySearch(country, tbSearch.Text);
    }

    private void ClearTextFields()
    {
      tbSelectedLocation.Text = string.Empty;
      tbPCode.Text = string.Empty;
      tbState.Text = string.Empty;
      tbSelectedLocation.Tag = null;
    }

    private void DisableLocationFields()
    {
      tbSelectedLocation.Enabled = false;
      tbState.Enabled = false;
      tbPCode.Enabled = false;
    }

    private void EnableLocationFields()
    {
      tbSelectedLocation.Enabled = true;
      tbState.Enabled = true;
      tbPCode.Enabled = true;
    }

    private void ExeCuteScript(object sender, MessageBusEventArgs<Script> e)
    {
      try
      {
        // Call the method in the object
        if (Visible && mapBrowser.Document != null)
        {
          mapBrowser.Document.InvokeScript(e.Message.Command, e.Message.Args);
        }
      }
      catch (InvalidCastException) {}
    }

    /// <summary>
    /// Relies on InputsAreMissing having passed, because it casts and dereferences the Tag and the
    /// selected country. The text boxes overwrite the values found by the search, and GStart and
    /// GEnd are reset to 0.
    /// </summary>
    private Location GetLocationFromInputValues()
    {
      var country = (Country) cbCountries.SelectedItem;
      var location = (Location) tbSelectedLocation.Tag;
      location.Country = country.wmo3;
      location.GStart = 0;
      location.GEnd = 0;
      location.State = tbState.Text;
      location.PCode = tbPCode.Text;
      location.Name = tbSelectedLocation.Text;

      log.Debug("call create wbv for loc" + location);

      return location;
    }

    /// <summary>
    /// Checks in order: empty name (focuses the box and tints it light blue), no location object in
    /// Tag (fails silently), and no country (shows a message box). The first failure stops the
    /// checks.
    /// </summary>
    private bool InputsAreMissing()
    {
      if (string.IsNullOrEmpty(tbSelectedLocation.Text))
      {
        log.Debug("SelectedLocation text is empty");
        tbSelectedLocation.Focus();
        tbSelectedLocation.BackColor = Color.LightBlue;
        return true;
      }
      if (tbSelectedLocation.Tag == null)
      {
        return true;
      }
      if (cbCountries.SelectedItem == null)
      {
        log.Debug("country is null");
        MessageBox.Show(Properties.Resources.no_country_selected);
        return true;
      }
      return false;
    }

    private void MessageNotifier(string message)
    {
      // Example: with text "X", notice "Y" gives "X", a newline, then "Y". BeginInvoke queues the
      // update on the control's thread and does not wait for it.
      try
      {
        // BeginInvoke throws if the window handle does not exist yet. The catch then drops the
        // notice.
        // An empty notice clears the earlier messages; any other notice is added below them.
        MethodInvoker method = delegate { MessageContainer.Text = (string.IsNullOrEmpty(message) ? string.Empty : MessageContainer.Text) + Environment.NewLine + message; };

        BeginInvoke(method);
      }
      catch {}
    }

    private void PostalCodeSearch()
    {
      ClearTextFields();
      ShowBusyImage();

      var country = (Country) cbCountries.SelectedItem;
      _presenter.PostalCodeSearch(country, tbSearch.Text);
    }

    /// <summary>
    /// Example: small puts the parent at 712 with OK at 517 and Cancel at 599. Large puts it at 990
    /// with OK at 795 and Cancel at 877. Both buttons move by 278, which is 990 - 712. Help and the
    /// message box move or grow by 105 instead.
    /// </summary>
    private void ResizeGui(bool small)
    {
      if (small)
      {
        _presenter.SetParentWidth(712);
        btnOk.Location = new Point {X = 517, Y = 490};
        btnHelp.Location = new Point {X = 479, Y = 490};
        btnCancel.Location = new Point {X = 599, Y = 490};
        MessageContainer.Width = 421;
      }
      else
      {
        _presenter.SetParentWidth(990);
        btnOk.Location = new Point {X = 795, Y = 490};
        btnHelp.Location = new Point {X = 584, Y = 490};
        btnCancel.Location = new Point {X = 877, Y = 490};
        MessageContainer.Width = 526;
      }
    }

    private void Search()
    {
      // Cleared even when the search text is empty, so a later map load no longer calls
      // CountrySelected.
      _listenToMapLoadCompleted = false;
      if (string.IsNullOrEmpty(tbSearch.Text))
      {
        return;
      }

      if (rbPlz.Checked)
      {
        PostalCodeSearch();
      }
      else
      {
        CitySearch();
      }
    }

    /// <summary>
    /// Locks the search inputs while a search runs. HideBusyImage unlocks them, but SearchSuccess
    /// only hides the image.
    /// </summary>
    private void ShowBusyImage()
    {
      waitImg.Visible = true;
      cbCountries.Enabled = false;
      btnPlzSearch.Enabled = false;
      tbSearch.Enabled = false;
    }

    private void TbSearchPhrase(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == Keys.Enter)
      {
        Search();
      }
    }

    /// <summary>
    /// Disabling first makes the timer fire once per DocumentCompleted, 4000 ms after the page
    /// finishes.
    /// </summary>
    private void Timer1Tick(object sender, EventArgs e)
    {
      timer1.Enabled = false;
      if (_presenter != null)
      {
        _presenter.CountrySelected();
      }
    }

    #region Control Events

    private void btnCancel_Click(object sender, EventArgs e)
    {
      _presenter.CloseParent();
    }

    private void btnHelp_Click(object sender, EventArgs e)
    {
      DomainEvents.Raise(new ShowHelpId {Id = "4030"});
    }

    private void btnOk_Click(object sender, EventArgs e)
    {
      // Disabled while the run is created, so a second click cannot start another. It is enabled
      // again only after the presenter returns, and stays disabled if inputs are missing.
      btnOk.Enabled = false;
      if (InputsAreMissing())
      {
        return;
      }

      log.Debug("start creating data");

      var location = GetLocationFromInputValues();

      if (rbMeteonorm.Checked)
      {
        // Only the Meteonorm path stamps a data source here. The import path passes the location
        // as the form built it.
        location.DSource = "Meteonorm 7 (i)";
        _presenter.CreateWbv(location);
      }
      else
      {
        _presenter.CreateWbvFromDataImportValues(location);
      }
     
      btnOk.Enabled = true;
    }

    private void cbCountries_SelectionChangeCommitted(object sender, EventArgs e)
    {
      // SelectionChangeCommitted fires on user picks only, not when SetSelectedCountry sets the
      // value in code. The `as` cast passes null for a non-Country item.
      _presenter.CountrySelected(cbCountries.SelectedItem as Country);
    }

    private void mapBrowser_DocumentCompleted(object sender,
                                              WebBrowserDocumentCompletedEventArgs e)
    {
      timer1.Enabled = true;
    }

    /// <summary>
    /// Both radios share a group, so switching in either direction raises this event. If inputs are
    /// missing, the view and layout stay as they are. Data entry needs an attached import view,
    /// because it is dereferenced without a check.
    /// </summary>
    private void rbMeteonorm_CheckedChanged(object sender, EventArgs e)
    {
      if (InputsAreMissing())
      {
        return;
      }

      ResizeGui(rbDatenEingabe.Checked);

      if (rbDatenEingabe.Checked)
      {
        var location = GetLocationFromInputValues();
        _presenter.ShowDataInput(location);
        _dataImportView.Visible = true;
        mapBrowser.Visible = false;
      }
      else
      {
        if (_dataImportView != null)
        {
          _dataImportView.Visible = false;
        }
        mapBrowser.Visible = true;
      }
    }

    private void tbSelectedLocation_KeyUp(object sender, KeyEventArgs e)
    {
      // Each key release pushes the current name to the presenter's popup text.
      _presenter.SetTextInPopup(tbSelectedLocation.Text);
    }

    #endregion

    protected override void Dispose(bool disposing)
    {
      if (disposing)
      {
        // Detaches from the static bus and from DomainEvents, so the singletons no longer
        // reference this disposed control.
        MessageBus<Script>.Instance.MessageReceiver -= ExeCuteScript;
        DomainEvents.Unregister(_noticeReceiver);
      }
      if (disposing && components != null)
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Builds the controls and applies their localized layout from resources. Grouping the source
    /// radios means one CheckedChanged handler covers both. The timer interval is 4000 ms, and the
    /// browser starts at a fixed absolute URL with DocumentCompleted wired.
    /// </summary>
    private void InitializeComponent()
    {
      components = new Container();
      var resources = new ComponentResourceManager(typeof (InterpolationView));
      cbCountries = new ComboBox();
      groupBox5 = new GroupBox();
      groupBox3 = new GroupBox();
      rbCitySearch = new RadioButton();
      rbPlz = new RadioButton();
      waitImg = new PictureBox();
      tbSearch = new TextBox();
      btnPlzSearch = new Button();
      CountriesBinding = new BindingSource(components);
      groupBox2 = new GroupBox();
      lbProgress = new Label();
      progressBar = new NewProgressBar();
      label4 = new Label();
      label3 = new Label();
      label1 = new Label();
      tbPCode = new TextBox();
      tbState = new TextBox();
      tbSelectedLocation = new TextBox();
      mapBrowser = new WebBrowser();
      btnCheckConnection = new Button();
      timer1 = new System.Windows.Forms.Timer(components);
      btnHelp = new Button();
      btnCancel = new Button();
      btnOk = new Button();
      MessageContainer = new TextBox();
      groupBox1 = new GroupBox();
      rbDatenEingabe = new RadioButton();
      rbMeteonorm = new RadioButton();
      groupBox5.SuspendLayout();
      groupBox3.SuspendLayout();
      ((ISupportInitialize) waitImg).BeginInit();
      ((ISupportInitialize) CountriesBinding).BeginInit();
      groupBox2.SuspendLayout();
      groupBox1.SuspendLayout();
      SuspendLayout();

      // cbCountries
      resources.ApplyResources(cbCountries, "cbCountries");
      cbCountries.FormattingEnabled = true;
      cbCountries.Name = "cbCountries";
      cbCountries.SelectionChangeCommitted += cbCountries_SelectionChangeCommitted;

      // groupBox5
      groupBox5.BackColor = SystemColors.Control;
      groupBox5.Controls.Add(cbCountries);
      resources.ApplyResources(groupBox5, "groupBox5");
      groupBox5.Name = "groupBox5";
      groupBox5.TabStop = false;

      // groupBox3
      groupBox3.BackColor = SystemColors.Control;
      groupBox3.Controls.Add(rbCitySearch);
      groupBox3.Controls.Add(rbPlz);
      groupBox3.Controls.Add(waitImg);
      groupBox3.Controls.Add(tbSearch);
      groupBox3.Controls.Add(btnPlzSearch);
      resources.ApplyResources(groupBox3, "groupBox3");
      groupBox3.Name = "groupBox3";
      groupBox3.TabStop = false;

      // rbCitySearch
      resources.ApplyResources(rbCitySearch, "rbCitySearch");
      rbCitySearch.Checked = true;
      rbCitySearch.Name = "rbCitySearch";
      rbCitySearch.TabStop = true;
      rbCitySearch.UseVisualStyleBackColor = true;

      // rbPlz
      resources.ApplyResources(rbPlz, "rbPlz");
      rbPlz.Name = "rbPlz";
      rbPlz.UseVisualStyleBackColor = true;

      // waitImg
      resources.ApplyResources(waitImg, "waitImg");
      waitImg.Name = "waitImg";
      waitImg.TabStop = false;

      // tbSearch
      resources.ApplyResources(tbSearch, "tbSearch");
      tbSearch.Name = "tbSearch";
      tbSearch.KeyUp += TbSearchPhrase;

      // btnPlzSearch
      btnPlzSearch.AccessibleRole = AccessibleRole.Default;
      resources.ApplyResources(btnPlzSearch, "btnPlzSearch");
      btnPlzSearch.Name = "btnPlzSearch";
      btnPlzSearch.UseVisualStyleBackColor = true;
      btnPlzSearch.Click += BtnPlzSearchClick;

      // CountriesBinding
      CountriesBinding.Sort = "";

      // groupBox2
      groupBox2.Controls.Add(lbProgress);
      groupBox2.Controls.Add(progressBar);
      groupBox2.Controls.Add(label4);
      groupBox2.Controls.Add(label3);
      groupBox2.Controls.Add(label1);
      groupBox2.Controls.Add(tbPCode);
      groupBox2.Controls.Add(tbState);
      groupBox2.Controls.Add(tbSelectedLocation);
      groupBox2.ForeColor = SystemColors.ControlText;
      resources.ApplyResources(groupBox2, "groupBox2");
      groupBox2.Name = "groupBox2";
      groupBox2.TabStop = false;

      // lbProgress
      resources.ApplyResources(lbProgress, "lbProgress");
      lbProgress.Name = "lbProgress";

      // progressBar
      resources.ApplyResources(progressBar, "progressBar");
      progressBar.Name = "progressBar";

      // label4
      resources.ApplyResources(label4, "label4");
      label4.Name = "label4";

      // label3
      resources.ApplyResources(label3, "label3");
      label3.Name = "label3";

      // label1
      resources.ApplyResources(label1, "label1");
      label1.Name = "label1";

      // tbPCode
      resources.ApplyResources(tbPCode, "tbPCode");
      tbPCode.Name = "tbPCode";

      // tbState
      resources.ApplyResources(tbState, "tbState");
      tbState.Name = "tbState";

      // tbSelectedLocation
      resources.ApplyResources(tbSelectedLocation, "tbSelectedLocation");
      tbSelectedLocation.Name = "tbSelectedLocation";
      tbSelectedLocation.KeyUp += tbSelectedLocation_KeyUp;

      // mapBrowser
      resources.ApplyResources(mapBrowser, "mapBrowser");
      mapBrowser.IsWebBrowserContextMenuEnabled = false;
      mapBrowser.Name = "mapBrowser";
      mapBrowser.ScriptErrorsSuppressed = true;
      mapBrowser.ScrollBarsEnabled = false;
      mapBrowser.Url = new Uri("http://maps.example/map", UriKind.Absolute);
      mapBrowser.DocumentCompleted += mapBrowser_DocumentCompleted;

      // btnCheckConnection
      resources.ApplyResources(btnCheckConnection, "btnCheckConnection");
      btnCheckConnection.Name = "btnCheckConnection";
      btnCheckConnection.UseVisualStyleBackColor = true;
      btnCheckConnection.Click += BtnCheckConnectionClick;

      // timer1
      timer1.Interval = 4000;
      timer1.Tick += Timer1Tick;

      // btnHelp
      resources.ApplyResources(btnHelp, "btnHelp");
      btnHelp.Name = "btnHelp";
      btnHelp.UseVisualStyleBackColor = true;
      btnHelp.Click += btnHelp_Click;

      // btnCancel
      resources.ApplyResources(btnCancel, "btnCancel");
      btnCancel.Name = "btnCancel";
      btnCancel.UseVisualStyleBackColor = true;
      btnCancel.Click += btnCancel_Click;

      // btnOk
      resources.ApplyResources(btnOk, "btnOk");
      btnOk.Name = "btnOk";
      btnOk.UseVisualStyleBackColor = true;
      btnOk.Click += btnOk_Click;

      // MessageContainer
      resources.ApplyResources(MessageContainer, "MessageContainer");
      MessageContainer.Name = "MessageContainer";
      MessageContainer.ReadOnly = true;

      // groupBox1
      groupBox1.BackColor = SystemColors.Control;
      groupBox1.Controls.Add(rbDatenEingabe);
      groupBox1.Controls.Add(rbMeteonorm);
      resources.ApplyResources(groupBox1, "groupBox1");
      groupBox1.Name = "groupBox1";
      groupBox1.TabStop = false;

      // rbDatenEingabe
      resources.ApplyResources(rbDatenEingabe, "rbDatenEingabe");
      rbDatenEingabe.Name = "rbDatenEingabe";
      rbDatenEingabe.UseVisualStyleBackColor = true;

      // rbMeteonorm
      resources.ApplyResources(rbMeteonorm, "rbMeteonorm");
      rbMeteonorm.Checked = true;
      rbMeteonorm.Name = "rbMeteonorm";
      rbMeteonorm.TabStop = true;
      rbMeteonorm.UseVisualStyleBackColor = true;
      rbMeteonorm.CheckedChanged += rbMeteonorm_CheckedChanged;

      // InterpolationView
      AutoScaleMode = AutoScaleMode.None;
      Controls.Add(groupBox1);
      Controls.Add(MessageContainer);
      Controls.Add(btnHelp);
      Controls.Add(btnCancel);
      Controls.Add(btnOk);
      Controls.Add(btnCheckConnection);
      Controls.Add(mapBrowser);
      Controls.Add(groupBox2);
      Controls.Add(groupBox5);
      Controls.Add(groupBox3);
      Name = "InterpolationView";
      resources.ApplyResources(this, "$this");
      groupBox5.ResumeLayout(false);
      groupBox3.ResumeLayout(false);
      groupBox3.PerformLayout();
      ((ISupportInitialize) waitImg).EndInit();
      ((ISupportInitialize) CountriesBinding).EndInit();
      groupBox2.ResumeLayout(false);
      groupBox2.PerformLayout();
      groupBox1.ResumeLayout(false);
      groupBox1.PerformLayout();
      ResumeLayout(false);
      PerformLayout();
    }
  }
}
