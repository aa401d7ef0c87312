using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common.BinFiles;
using QuareTix.PV.Calculation;
using QuareTix.PV.DB;
using QuareTix.PV.Serialization;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.DB {
    public class DbFastSelectionPresenter {
		private readonly IDbEditView<DbFastselectionViewModel> m_view;
		private readonly ProductService2 m_service;

		private DbFastselectionViewModel m_viewModel;

		
		private List<DbFastDataset2ViewModel> m_ProductsFromRepo = new List<DbFastDataset2ViewModel>();
		private Dictionary<Guid, string> m_CompaniesFromRepo = new Dictionary<Guid, string>();
		private Dictionary<Guid, DbFastDataset2ViewModel> m_ProductFromRepo = new Dictionary<Guid, DbFastDataset2ViewModel>();
		private List<KeyValuePair<string, string>> m_validCompModelCombinations = new List<KeyValuePair<string, string>>();

      	private Guid m_productTypeId;

		private Action<Guid> onChange;
		private IDbViewLoader loader;

		/// <summary>
		/// define module type and selected product for this instance
		/// </summary>
		/// <param name="view"></param>
		/// <param name="service"></param>
		/// <param name="productTypId"></param>
		/// <param name="selectedProductId"></param>
		/// <param name="notifyOnChange"></param>
		public DbFastSelectionPresenter(IDbEditView<DbFastselectionViewModel> view, ProductService2 service, IDbViewLoader viewLoader,
		 Guid productTypId, Guid selectedProductId, Action<Guid> notifyOnChange) {
      		m_productTypeId = productTypId;
      		m_view = view;
			m_service = service;
			loader = viewLoader;

			m_viewModel = new DbFastselectionViewModel();
			SelectedProductId = selectedProductId;
			LastAssignedProductId = selectedProductId;
			SelectedProductIdChanged = notifyOnChange;
		}


		#region Init + Refresh

		public void RefreshDatabase() {
			LoadProductsFromDB();
		}
       
        private void LoadProductsFromDB()
        {
			// create list of ProductOrTariff objects for this ModuleType
			var productsAndTariffs = m_service.GetAllDataSetsFromProductType(m_productTypeId);
			m_ProductFromRepo.Clear();
			m_CompaniesFromRepo.Clear();
			m_validCompModelCombinations.Clear();
            
			// add every element to the lookup tables of products, companies and valid combinations
			foreach(var item in productsAndTariffs) {
				// Kept as a list, so duplicate company/model pairs are allowed and only membership
				// is tested.
				m_validCompModelCombinations.Add(new KeyValuePair<string, string>(item.CompanyOrCountryName, item.ProductOrTariffName));
				// Dictionary.Add throws on a duplicate product id, so each id may occur only once
				// per product type.
				m_ProductFromRepo.Add(item.ProductOrTariffId, item);
				// Several products share one company, and only the first name seen is kept for
				// each company id.
				if (!m_CompaniesFromRepo.ContainsKey(item.CompanyOrCountryId)) {
					m_CompaniesFromRepo.Add(item.CompanyOrCountryId, item.CompanyOrCountryName);
				}
			}
        }

        private void SetFavoriteConditions()
        {
           // Every type other than PV modules reads the inverter setting.
           m_viewModel.OnlyFavorites = m_productTypeId.Equals(DBProductTypeInfo.PvModuleId) ? FavoritesRepo.OnlyWithFavoritesPvModule : FavoritesRepo.OnlyWithFavoritesInv;    
        }

        public void Initialize() {
			SetFavoriteConditions();
			
			m_viewModel.OnAvailableDatasets1Changed = new DelegateCommand(AvailableOption1changed);
			m_viewModel.OnAvailableDatsets2Changed = new DelegateCommand(ProductChanged);
			m_viewModel.OnOnlyFavoritesChanged = new DelegateCommand(FavoritesChanged);
			m_viewModel.OnShowExtendedSelection = new DelegateCommand(LoadProductSelectionViewFromDBModule);
			m_viewModel.OnConfigureFavorites = new DelegateCommand(LoadProductFavoritesFromDB);
			m_viewModel.OnShowEditor = new DelegateCommand(LoadProductEditView);

			m_view.ViewModel = m_viewModel;

			// Order matters: the lookup tables must be filled before the selection is read from
			// them, and companies must be filtered before products, because the product filter
			// falls back to the first filtered company.
			LoadProductsFromDB();       
			m_InitSelectedElements();
            FilterCompaniesFromProductSelection();
            FilterProductsFromCompanySeletion();
            m_view.Initialize();
        }
       #endregion

        #region DB ComboboxElementGrider

        public bool DatasetExistsInDB(String company, String model) {

			if (m_validCompModelCombinations.Contains(new KeyValuePair<string, string>(company, model)))
				return true;
			return false;
		}

		public bool CompanyExists(String company) {
			return m_CompaniesFromRepo.ContainsValue (company);
		}
		
		/// <summary>
		/// id1 is the company id and id2 the product id. Both lists are rebuilt and the view
		/// reinitialised for the new selection.
		/// </summary>
		public void ChangeSelectedProductId(Guid id1, Guid id2) {
			LastAssignedProductId = id2;
			SelectedProductId = id2;
			m_viewModel.SelectedDataset1Id = id1;

			FilterCompaniesFromProductSelection();
			FilterProductsFromCompanySeletion();

			if (m_viewModel.OnRefreshView != null)
				m_viewModel.OnRefreshView.Execute(null);

			m_view.Initialize ();
		}

		//Collect valid comboboxitems for the selected item in the dropdownlist
		private void FilterProductsFromCompanySeletion() {
			List<DbFastDataset2ViewModel> availableComboboxItems;
			// Both branches assign a new list; the old one stays bound to the model box until the
			// view rebinds, so it is not emptied here (an emptied bound list breaks the selection).
			//Und falls Favoriten gesetzt sind
			if (m_viewModel.OnlyFavorites)				
			{
				availableComboboxItems = m_ProductsFromRepo;

				//Finde alle Produkte/Tarife des selektierten Herstellers
				m_viewModel.FilteredDatasets2 = availableComboboxItems.Where(a => a.CompanyOrCountryId.Equals(m_viewModel.SelectedDataset1Id)).Select(a => a).ToList();
			   
				//Falls keine passenden Produkte gefunden wurden
				if (m_viewModel.FilteredDatasets2.Count == 0)
				{
					//Setze die erste Hersteller-ID ein die gefunden wurde
					Guid id1 = m_viewModel.FilteredDatasets1.FirstOrDefault().Key;

					//Finde alle Produkte in Favoriten von diesem Hersteller
					m_viewModel.FilteredDatasets2 = availableComboboxItems.Where(a => a.CompanyOrCountryId.Equals(id1)).Select(a => a).ToList();
				}
			}
			else	//Falls keine Favoriten gesetzt sind
			{
				// Discontinued products are hidden except the currently selected one, so an
				// existing selection is not dropped from the list.
				var tempList = m_ProductFromRepo.Where(kvp => kvp.Value.CompanyOrCountryId == m_viewModel.SelectedDataset1Id && (!kvp.Value.Discontinued || kvp.Key.Equals(SelectedProductId))).Select(kvp => kvp.Value).ToList();
				m_viewModel.FilteredDatasets2 = tempList;
			}
			
		}
		private void FilterCompaniesFromProductSelection() {

			// Dropping the cached favorites forces the next FavoritesRepo access to build a new
			// Favorites instance, so lists reflect the latest stored favorites.
			favoritesRepo = null;
			m_viewModel.FilteredDatasets1.Clear();
			//Prüfe ob das aktuelle Produkt in Favoriten ist, damit dieses auch in den Favoriten angezeigt wird
			DbFastDataset2ViewModel prjObj;
			m_ProductFromRepo.TryGetValue(SelectedProductId, out prjObj);
			var flist1 = FavoritesRepo.GetAllCompanies();
			var flist2 = FavoritesRepo.GetAllProductsInFavorites();
			//Wende die richtigen Filter an
			m_ProductsFromRepo = m_ProductFromRepo.Where(kvp => flist2.Contains(kvp.Key)).Select(x => x.Value).ToList();
			// The current product is appended even when it is not a favorite, so the selection
			// stays visible while only favorites are shown.
			if (prjObj != null && m_ProductsFromRepo.FirstOrDefault(x => x.ProductOrTariffId.Equals(prjObj.ProductOrTariffId)) == null)
			{
				m_ProductsFromRepo.Add(prjObj);
			}

			// Companies are kept if they hold favorites or own the current product, sorted by
			// name. An empty result turns the favorites filter off and hides its checkbox.
			var temp = m_CompaniesFromRepo.Where(kvp => (flist1.Contains(kvp.Key) || (prjObj != null && kvp.Key.Equals(prjObj.CompanyOrCountryId)))).Select(kvp => kvp).OrderBy(kvp => kvp.Value).ToDictionary(kvp => kvp.Key, kvp => kvp.Value);
			if (temp.Count == 0)
			{
				m_viewModel.OnlyFavorites = false;
				m_viewModel.IsFavoritesSelectionVisible = false;
			}
			else
			{
				m_viewModel.IsFavoritesSelectionVisible = true;
			}
			//Falls Favoriten gesetzt sind, filtern
			if (m_viewModel.OnlyFavorites)
			{
				m_viewModel.FilteredDatasets1 = temp;
			}
			else	//Falls keine Favoriten gesetzt sind, lade alle Hersteller ein
			{
				m_viewModel.FilteredDatasets1 = m_CompaniesFromRepo.Select(kvp => { return kvp; }).OrderBy(kvp => kvp.Value).ToDictionary(kvp => kvp.Key, kvp => kvp.Value);
			}
		}

		private void FavoritesChanged()
		{
			FilterCompaniesFromProductSelection();
			FilterProductsFromCompanySeletion();
			// Listeners are told the current product before the favorites flag is saved, since
			// filtering may have changed the flag.
			if (SelectedProductIdChanged != null)
				SelectedProductIdChanged(m_viewModel.SelectedDataset2Id);

            // Only PV modules and grid-connected inverters persist the favorites flag. For other
            // product types the flag changes only in the view model, while the config file is
            // still written.
            if (m_productTypeId.Equals(DBProductTypeInfo.PvModuleId))
            {
                FavoritesRepo.OnlyWithFavoritesPvModule = m_viewModel.OnlyFavorites;
            }

            if (m_productTypeId.Equals(DBProductTypeInfo.InvGridConId))
            {
                FavoritesRepo.OnlyWithFavoritesInv = m_viewModel.OnlyFavorites;
            }

            FavoritesRepo.WriteToConfigFile();
		}

		private void LoadProductEditView() {
			loader.LoadProductEditView(m_productTypeId, m_viewModel.SelectedDataset2Id, true, false);
		}

		private void LoadProductSelectionViewFromDBModule() {
			var prod = loader.LoadSelectionViewFromProductType(m_productTypeId, m_viewModel.SelectedDataset2Id);
			// A null result means nothing was chosen, and the current selection stays as it is.
			if (prod == null)
				return;
			// The database is reloaded first because the chosen product may have been added or
			// edited in the extended selection and must be present in the lookup tables.
			RefreshDatabase();
			ChangeSelectedProductId(prod._Company.ID, prod.ID);
			if (SelectedProductIdChanged != null)
				SelectedProductIdChanged(prod.ID);
		}

		private Action<Guid> SelectedProductIdChanged {
			get {
				return onChange;
			}
			set {
				onChange = value;
			}
		}

		private Guid LastAssignedProductId { get; set; }

      /// <summary>
      /// ID of the module which is selected in the main view of PVSOL
      /// </summary>
      public Guid SelectedProductId {
         get {
            return m_viewModel.SelectedDataset2Id;
         }
         set {
            m_viewModel.SelectedDataset2Id = value;
         }
      }

      #endregion

      #region Fill the ListViewControls

      protected IFavorites favoritesRepo;
      /// <summary>
      /// Accessor to the list of favorite elements
      /// </summary>
      protected IFavorites FavoritesRepo {
         get {
            return favoritesRepo ?? (favoritesRepo = new Favorites());
         }
      }

      private void LoadProductFavoritesFromDB()
      {
          // Lists are rebuilt only when the favorites dialog reports a change.
          if (!loader.ConfigureFavorites(m_productTypeId))
              return;
          favoritesRepo = null;
		  FilterCompaniesFromProductSelection();
		  FilterProductsFromCompanySeletion();

		  // refresh the gui
		  m_InitSelectedElements();
      }

      private void m_InitSelectedElements()
      {
         // An empty or unknown id leaves the selection as it is.
         DbFastDataset2ViewModel selectedProduct;
         m_ProductFromRepo.TryGetValue(SelectedProductId, out selectedProduct);
         if (selectedProduct != null)
         {
            m_view.ViewModel.SelectedDataset2Id = selectedProduct.ProductOrTariffId;
            m_view.ViewModel.SelectedDataset1Id = selectedProduct.CompanyOrCountryId;
         }
      }

      private void ProductChanged()
      {
		  NotifySelectedProductChanged();
      }

      private void NotifySelectedProductChanged()
      {
		  if (SelectedProductIdChanged != null)
		  {
			  SelectedProductIdChanged(m_viewModel.SelectedDataset2Id);
		  }
      }

      private void AvailableOption1changed()
      {
		  FilterProductsFromCompanySeletion();

		  // Falls verfügbare Produkte gefunden wurden, das erste davon auswählen
		  var selectedProduct = m_viewModel.FilteredDatasets2.FirstOrDefault();
	      // Choosing a company selects its first listed product, or Guid.Empty when it has none,
	      // and listeners are notified with that id.
	      m_viewModel.SelectedDataset2Id = selectedProduct==null ? Guid.Empty : selectedProduct.ProductOrTariffId;		
		  if (SelectedProductIdChanged != null)
		  {
			  SelectedProductIdChanged(m_viewModel.SelectedDataset2Id);
		  }
      }
      #endregion
   }
}
