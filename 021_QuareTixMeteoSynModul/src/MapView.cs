/*
 * Shows a web map beside country, state and location pickers and forwards user actions to a
 * MapPresenter, which pushes data back through the public Set methods. The browser's
 * ObjectForScripting is this control, so page script can reach its public members. Script commands
 * arrive over MessageBus<Script> and run in the loaded page. AttachPresenter must be called before
 * most handlers run, since they use _presenter without checking for null. ListenToMapLoadCompleted
 * makes MapLoadCompleted act once per country selection or reconnect.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Reactive.Linq;

namespace QuareTix.MeteoSynModul
{
    public partial class MapView : UserControl
    {
        private readonly CreateView _createView;
        private MapPresenter _presenter;
        /// <summary>
        /// A one-shot flag, cleared by MapLoadCompleted and set again by SetOnline and by
        /// committing a country choice.
        /// </summary>
        public bool ListenToMapLoadCompleted = true;
        
        public MapView(CreateView createView)
        {
			_createView = createView;
        	InitializeComponent();
            MessageBus<Script>.Instance.MessageReceiver += ExeCuteScript;
            GuiConfigurator.Instance.ConfigureControls(this);
            mapBrowser.ObjectForScripting = this;
            // With the "local" feature on, the map comes from a local address and script errors
            // are shown instead of suppressed.
            if (FeatureToggle.IsOn("local"))
            {
                mapBrowser.Url = new Uri("http://localhost:51871/map");
                mapBrowser.ScriptErrorsSuppressed = false;
            }
            
            
        }

        /// <summary>
        /// Call this on the UI thread, because the filter subscription posts to the
        /// SynchronizationContext current at call time. Each call adds another subscription.
        /// </summary>
        public void AttachPresenter(MapPresenter presenter)
        {
            _presenter = presenter;
            mapBrowser.ObjectForScripting = this;
            //LAZY SEARCH FOR FILTERING
        	var textChangedEvent = Observable.FromEventPattern(filter, "TextChanged");
			// Throttle waits for 500 ms without typing, so typing "Berl" quickly filters once
			// rather than four times.
			var throttled = textChangedEvent.Throttle(TimeSpan.FromMilliseconds(500));
	        throttled.ObserveOn(System.Threading.SynchronizationContext.Current).Subscribe(s=>
			                                {
			                                	DiagnosticFeatures();
			                                	// Diagnostic commands run first, then the list is
			                                	// refiltered by the filter text and the selected
			                                	// state.
			                                	SetCities(_presenter.FilterCities(filter.Text,(string)cbStates.SelectedItem));
			                                });
			        

        }

        /// <summary>
        /// Filter texts starting with '#' are debug commands that change the map address or show
        /// script errors.
        /// </summary>
        private void DiagnosticFeatures()
        {
        	
            if (filter.Text == "#local")
            {
                mapBrowser.Url = new Uri("http://tiles.example:83/map");
            }
            if (filter.Text == "#jserrors")
            {
                mapBrowser.ScriptErrorsSuppressed = false;
            }
            if (filter.Text.Contains("#http://"))
            {
                try
                {
                    mapBrowser.Url = new Uri(filter.Text.Replace("#", string.Empty));
                }
                catch (Exception)
                {
                }
            }
        }

        public void GetNearest(string location)
        {
            var loc = new MapBrowserLocation(location);
            var city = loc.city;
            _presenter.MarkNearestCities(city);
        }

        public void HideBusyImage()
        {
            waitImg.Visible = false;
            cbCountries.Enabled = true;
            cbStates.Enabled = true;
            btnPlzSearch.Enabled = true;
            tbPlzSearch.Enabled = true;

        }

        /// <summary>
        /// Empty, but public and therefore reachable from page script.
        /// </summary>
        public void InitMap()
        {
        }

        /// <summary>
        /// It does nothing until a presenter is attached. Bounds for the selected country are set
        /// before the flag is cleared, and the current list selection is then sent to the
        /// presenter.
        /// </summary>
        public void MapLoadCompleted()
        {
            if (_presenter == null) return;
            if (!ListenToMapLoadCompleted) return;
            _presenter.SetBoundingForSelectedCountry();
            ListenToMapLoadCompleted = false;
            SetSelectedCity();
        }

        public void Notify(string message)
        {
            DomainEvents.Raise(new Notice {Message = message});
        }

        public void SearchSuccess()
        {
            HideBusyImage();
        }

        public void SelectedLocation(string id)
        {
            _presenter.GetCity(id);
        }

        public void SetActualBorders(string jsBborder)
        {
            _presenter.SetActualBorders(jsBborder);
        }

        /// <summary>
        /// ValueMember "ID" is what SetSelectedLocation matches against.
        /// </summary>
        public void SetCities(System.Collections.Generic.IList<Location> cities)
        {
            CitiesBinding.DataSource = cities;
            LocationList.DataSource = cities;
            LocationList.ValueMember = "ID";
            LocationList.DisplayMember = "Name";
        }

        /// <summary>
        /// ValueMember "wmo3" is what SetSelectedCountry matches against. The display member comes
        /// from the presenter, so it must be attached first.
        /// </summary>
        public void SetCountries(System.Collections.Generic.List<Country> countries)
        {
            CountriesBinding.DataSource = countries;
            cbCountries.DataSource = CountriesBinding; 
            cbCountries.ValueMember = "wmo3";
            cbCountries.DisplayMember = _presenter.GetDisplayMember();
        }

        public void SetInterpolationMode()
        {
            
                groupBox1.Hide();
          
         }

        public void SetMapMode()
        {
            groupBox1.Show();
        }

        public void SetOffLine()
        {
            mapBrowser.Visible = false;
            btnCheckConnection.Visible = true ;
        }

        public void SetOnline()
        {
            mapBrowser.Visible = true;
            btnCheckConnection.Visible = false ;
            ListenToMapLoadCompleted = true;
        }

        public void SetSelectedCountry(Country c)
        {
            cbCountries.SelectedValue = c.wmo3;
        }

        /// <summary>
        /// Errors from setting the selection are swallowed, leaving the previous selection.
        /// </summary>
        public void SetSelectedLocation(Location selected)
        {
            try
            {
                LocationList.SelectedValue = selected.ID;
            }
            catch (Exception)
            {


            }
        }

        
        /// <summary>
        /// The state box stays hidden for a null list or one whose entries are all null or empty,
        /// and its data source then keeps its old value. ["", "Bavaria"] shows it bound to the
        /// whole list, including the empty entry.
        /// </summary>
        public void SetStates(System.Collections.Generic.List<string> states)
        {
            cbStates.Visible = false;
            if (states != null)
            {

                for (int i = 0; i < states.Count;i++ )
                {
                    if (!string.IsNullOrEmpty(states[i]))
                    {
                        cbStates.Visible = true;
                        cbStates.DataSource = states ;
                        break;
                    }
                    
                }
            }
            
          }

        public void ShowInterpolationButton(bool withInterpolation)
        {
            btnNew.Visible = withInterpolation;
        }

        /// <summary>
        /// Bus messages may come from another thread, so they are marshalled with BeginInvoke.
        /// Commands are skipped while no document is loaded or the control is hidden.
        /// </summary>
        private void ExeCuteScript(object sender, MessageBusEventArgs<Script> e)
        {
            if (InvokeRequired)
            {
                MethodInvoker inv = delegate
                                        {
                                            if (mapBrowser.Document != null && Visible)
                                            {
                                                mapBrowser.Document.InvokeScript(e.Message.Command,
                                                                                 e.Message.Args);
                                            }
                                        };
                BeginInvoke(inv);
            }
            else
            {
                if (mapBrowser.Document != null && Visible)
                {
                    mapBrowser.Document.InvokeScript(e.Message.Command, e.Message.Args);
                }
            }
        }


        private void LocationListChanged(object sender, EventArgs e)
        {
            SetSelectedCity();
        }

        private void LocationList_KeyUp(object sender, KeyEventArgs e)
        {
            SetSelectedCity();
        }

        private void LocationList_SelectedIndexChanged(object sender, EventArgs e)
        {
            
        }

        private void LocationsContextMenu_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
           
        }


        /// <summary>
        /// The menu is enabled only when the selected location names a file that exists on disk.
        /// </summary>
        private void LocationsContextMenu_Opening_1(object sender, CancelEventArgs e)
        {
            Location city = (Location) LocationList.SelectedItem;
            LocationsContextMenu.Enabled = city != null && !String.IsNullOrEmpty(city.FileName) & System.IO.File.Exists(city.FileName);
        }

        private void MapView_Enter(object sender, EventArgs e)
        {
            _presenter.ViewIsEntered();
        }

        private void MapView_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Inputs stay disabled until HideBusyImage, which SearchSuccess also calls.
        /// </summary>
        private void PostalCodeSearch()
        {
            ShowBusyImage();
            var selectedCountry = (Country) cbCountries.SelectedItem;
            _presenter.PostalCodeSearch(selectedCountry, tbPlzSearch.Text);
        }

		
		private void SetSelectedCity()
        {
            // An empty list sends nothing to the presenter.
            if (LocationList.Items.Count <= 0) return;
            var selectedCity = (Location) LocationList.SelectedItem;
            _presenter.SetSelectedCity(selectedCity);
        }

        private void ShowBusyImage()
        {
            tbPlzSearch.Enabled = false;
            cbCountries.Enabled = false;
            cbStates.Enabled = false;
            waitImg.Visible = true;
            btnPlzSearch.Enabled = false;

        }

        private void StatesList_SelectionChangeCommitted(object sender, EventArgs e)
        {
            var cities = _presenter.GetCitiesForState((string)cbStates.SelectedItem);
            SetCities(cities);
        }

        private void btnCheckConnection_Click(object sender, EventArgs e)
        {
            _presenter.ShowView();
        }

        /// <summary>
        /// Script messages are not handled while the modal interpolation dialog is open. Afterwards
        /// the handler is attached again, cities and selections are reloaded so a newly created
        /// location can appear, and the help context returns to the map.
        /// </summary>
        private void btnNew_Click(object sender, EventArgs e)
        {      
            MessageBus<Script>.Instance.MessageReceiver -= ExeCuteScript;
            _createView.ShowInterpolation(this);
            MessageBus<Script>.Instance.MessageReceiver += ExeCuteScript;
            _presenter.RefreshCitiesModel();
            _presenter.SetSelectedCountryInView();
            _presenter.SetSelectedLocationInView();
            DomainEvents.Raise(new SetHelpId {Id = "4000"} );
        }

        private void button1_Click(object sender, EventArgs e)
        {
            PostalCodeSearch();
        }

        private void cbCountries_SelectedIndexChanged(object sender, EventArgs e)
        {
        }

        private void cbCountries_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // Re-arms MapLoadCompleted for the new country. Clearing the filter also starts the
            // throttled refilter.
            ListenToMapLoadCompleted = true;
            filter.Text = string.Empty;
            var c = (Country)cbCountries.SelectedItem;
            _presenter.CountrySelected(c.wmo3);
        }

        private void mapBrowser_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
        }

        private void showInFolder_Click(object sender, EventArgs e)
        {
            _presenter.ShowInFolder((Location)LocationList.SelectedItem);
        }


        private void textBox1_KeyDown(object sender, KeyEventArgs e)
        {

            if (e.KeyCode == Keys.Enter)
            {
                PostalCodeSearch();

            }
        }

        /// <summary>
        /// Acts once per enabling, because the first tick disables the timer.
        /// </summary>
        private void timer1_Tick(object sender, EventArgs e)
        {
            timer1.Enabled = false;
            if (_presenter != null)
            {
                _presenter.SetBoundingForSelectedCountry();
            }
        }
    }
}
