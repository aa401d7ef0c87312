/*
 * Drives a dialog for choosing favourite products and tariffs for one product type at a time. Two
 * in-memory lists back it: the products of the current type, and the working favourites set loaded
 * from the database. The view's commands update selection flags in both lists, and every change
 * rebuilds the two bound DataTables from them. Nothing is persisted until Save, which replaces all
 * stored favourites with the entries still checked. Initialize must run before any command, since
 * it creates the view model, tables and command bindings.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.IoC;
using QuareTix.PV.ViewModels;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Input;

namespace QuareTix.PV.Main.Model.DB
{
	public class DbConfigureFavoritesPresenter
	{
		protected IFavorites favoritesRepo;
		/// <summary>
		/// Resolved from the IoC container on first access and cached in the field afterwards.
		/// </summary>
		protected IFavorites FavoritesRepo
		{
			get { return favoritesRepo ?? (favoritesRepo = IoCFactory.Resolve<IFavorites>()); }
		}

		/// <summary>
		/// Non-discontinued entries of the current product type, sorted by company or country, then
		/// by name; reloaded on each type change.
		/// </summary>
		private List<DbFastDataset2ViewModel> list = new List<DbFastDataset2ViewModel>();
		/// <summary>
		/// Working favourites set across all product types. Unchecked entries stay in it with
		/// IsSelected false, so the favourites grid can still show them.
		/// </summary>
		private List<DbFastDataset2ViewModel> RemovedList = new List<DbFastDataset2ViewModel>();
		private Guid selectedProductType;
		private ProductService2 DbService = new ProductService2();
		private IDbEditView<DbConfigureFavoritesViewModel> view;
		private DbConfigureFavoritesViewModel ViewModel;

		public DbConfigureFavoritesPresenter(IDbEditView<DbConfigureFavoritesViewModel> view, Guid selectedProductType)
		{
			this.view = view;
			this.selectedProductType = selectedProductType;
		}


		/// <summary>
		/// Order matters: the tables must exist before SetLabelForCorC reads the CompOrCountry
		/// column, and favourites must load before FillProductTable derives each product's checked
		/// state from them. FillProductTable also clears and refills the companies dictionary
		/// assigned just before it.
		/// </summary>
		public void Initialize()
		{
			ViewModel = new DbConfigureFavoritesViewModel();
			view.ViewModel = ViewModel;
			CreateTables();
			CreateRemovedTable();
			ViewModel.OnProductTypeChange = new DelegateCommand(ProductTypeChanged);
			ViewModel.OnCompanyOrTarifChange = new DelegateCommand(CompanyOrTarifChanged);
			ViewModel.OnAddFavorite = new DelegateCommand<Guid>(AddFavorite);
			ViewModel.OnRemoveFavorite = new DelegateCommand<Guid>(RemoveFavorite);
			ViewModel.OnOk = new DelegateCommand(Save);
			ViewModel.OnSelectAll = new DelegateCommand(OnSelectAll);
			ViewModel.OnSelectAllFav = new DelegateCommand(OnSelectAllFav);
			ViewModel.OnDeSelectAll = new DelegateCommand(OnDeSelectAll);
			ViewModel.OnDeSelectAllFav = new DelegateCommand(OnDeSelectAllFav);
			ViewModel.SelectedProductTypeId = selectedProductType;
			ViewModel.CompaniesOrCountries = DbService.GetAllCompanyOrCountryForId(ViewModel.SelectedProductTypeId);
			FillProductTable();
			CheckCompanies();
			FillRemovedTable();
			FillListBox();
			ViewModel.ProductTypes.Add(DBProductTypeInfo.PvBatterieId, Main.Properties.Resources.RS_Batterie);
			ViewModel.ProductTypes.Add(DBProductTypeInfo.PvBatterieSystemId, Main.Properties.Resources.RS_Batteriesysteme);
			ViewModel.ProductTypes.Add(DBProductTypeInfo.DemandTariffId, Main.Properties.Resources.RS_Bezugstarif);
			ViewModel.ProductTypes.Add(DBProductTypeInfo.ProductionTariffId, Main.Properties.Resources.RS_Einspeisetarif);
			ViewModel.ProductTypes.Add(DBProductTypeInfo.PvModuleId, Main.Properties.Resources.RS_PVModule);
			ViewModel.ProductTypes.Add(DBProductTypeInfo.InvGridConId, Main.Properties.Resources.RS_Wechselrichter);

			view.Initialize();
		}

		private void CreateRemovedTable()
		{
			RemovedList = DbService.GetAllFromFavorites();

			// Everything already stored counts as chosen until the user unchecks it.
			RemovedList.ForEach(x => { x.IsSelected = true; });
		}

		private void FillRemovedTable()
		{
			ViewModel.FavoritesTable.Clear();

			// Shows only favourites of the selected type, sorted by company or country, then by
			// name, including unchecked ones.
			var tempList = RemovedList.Where(p => p.ProductTypeId.Equals(ViewModel.SelectedProductTypeId))
															.Select(p => p).OrderBy(p => p.CompanyOrCountryName).ThenBy(p => p.ProductOrTariffName).ToList();
			foreach (var item in tempList)
			{
				var row = ViewModel.FavoritesTable.NewRow();
				row["ProdId"] = item.ProductOrTariffId;
				row["ProdName"] = item.ProductOrTariffName;
				row["ProType"] = DBProductTypeInfo.ProductNameForProductType(item.ProductTypeId);
				row["CompOrCountry"] = item.CompanyOrCountryName;
				row["IsChecked"] = item.IsSelected;
				ViewModel.FavoritesTable.Rows.Add(row);

			}

		}

		private void FillListBox()
		{

			// Shows the products of the selected company or country, keeping the sort order that
			// FillProductTable gave the list.
			var data = list.Where(p => p.CompanyOrCountryId.Equals(view.ViewModel.SelectedCompanyOrCountry))
										 .Select(p => p).ToList();

			DataTable products = ViewModel.ProductOrTarifsTable;
			products.Clear();

			foreach (var item in data)
			{
				DataRow row = products.NewRow();
				row["ProdId"] = item.ProductOrTariffId;
				row["ProdName"] = item.ProductOrTariffName;
				row["IsChecked"] = item.IsSelected;
				products.Rows.Add(row);
			}
		}

		/// <summary>
		/// Columns without a type argument get the DataColumn default type. The caption of
		/// CompOrCountry is left blank here and is set by SetLabelForCorC once the product type is
		/// known.
		/// </summary>
		private void CreateTables()
		{
			DataTable products = new DataTable();
			ViewModel.ProductOrTarifsTable = products;
			DataColumn column;
			DataColumn column2;

			column2 = products.Columns.Add("IsChecked", typeof(bool));
			column2.Caption = Main.Properties.Resources.RS_Auswahl;
			column2 = products.Columns.Add();
			column2.ColumnName = "ProdId";
			column2.Caption = Main.Properties.Resources.RS_Typ;
			column = products.Columns.Add();
			column.ColumnName = "ProdName";
			column.Caption = "Name";
			ViewModel.FavoritesTable = new DataTable();

			column2 = ViewModel.FavoritesTable.Columns.Add("IsChecked", typeof(bool));

			column2.Caption = Main.Properties.Resources.RS_Auswahl;

			column2 = ViewModel.FavoritesTable.Columns.Add();
			column2.ColumnName = "ProdId";
			column2.Caption = "Name";
			column2 = ViewModel.FavoritesTable.Columns.Add();
			column2.ColumnName = "CompOrCountry";
			column2.Caption = string.Empty;//Land or Unternehmen

			column2 = ViewModel.FavoritesTable.Columns.Add();
			column2.ColumnName = "ProType";
			column2.Caption = Main.Properties.Resources.RS_Typ;
			column = ViewModel.FavoritesTable.Columns.Add();
			column.ColumnName = "ProdName";
			column.Caption = "Name";
		}
		/// <summary>
		/// Checks the product in the product list. If it is not yet a favourite, that same instance
		/// joins the favourites set, so later flag changes on it show in both grids.
		/// </summary>
		private void AddFavorite(Guid p)
		{
			var id = new Guid(p.ToString());
			// The id must belong to the current product list; this line does not check for null.
			var removedProduct = list.FirstOrDefault(x => x.ProductOrTariffId.Equals(id));
			removedProduct.IsSelected = true;

			var product = RemovedList.FirstOrDefault(x => x.ProductOrTariffId.Equals(id));
			if (product == null)
			{
				RemovedList.Add(removedProduct);
			}
			else
			{
				product.IsSelected = true;
			}
			FillRemovedTable();
			FillListBox();
		}

		private void CompanyOrTarifChanged()
		{
			CheckCompanies();
			FillListBox();
		}

		/// <summary>
		/// Stored favourites are cleared first, then only checked entries are re-added, so
		/// unchecked ones are dropped from storage.
		/// </summary>
		private void Save()
		{
			IFavorites favoritesRepo = FavoritesRepo;

			favoritesRepo.ClearAllFavorites();
			foreach (var data in RemovedList)
			{
				if (!data.IsSelected) continue;

				// Production and demand tariffs are stored as tariffs; every other type is stored
				// as a product.
				if (data.ProductTypeId.Equals(DBProductTypeInfo.ProductionTariffId) || data.ProductTypeId.Equals(DBProductTypeInfo.DemandTariffId))

					favoritesRepo.AddTarif(data.CompanyOrCountryId, data.ProductOrTariffId);
				else
					favoritesRepo.AddProduct(data.CompanyOrCountryId, data.ProductOrTariffId);
			}

		}

		/// <summary>
		/// Only items whose ProductTypeId matches the selected type are changed; items of other
		/// types in the passed list keep their flag.
		/// </summary>
		public void SelectOrDeselectAll(List<DbFastDataset2ViewModel> list, bool selected)
		{
			var tempList = list.Where(p => p.ProductTypeId.Equals(ViewModel.SelectedProductTypeId)).Select(x => x).ToList();
			foreach (var item in tempList)
			{
				item.IsSelected = selected;
			}
		}

		public void OnSelectAllFav()
		{
			var idsfav = RemovedList.Where(x => x.ProductTypeId.Equals(view.ViewModel.SelectedProductTypeId)).Select(x=>x).ToList();
			SelectOrDeselectAll(idsfav, true);

			// Product list entries are usually separate instances from the favourites, so matching
			// entries are found by product id and flagged too, keeping both grids in step.
			var idsNotList = list.FindAll(e => idsfav.FindAll(x => x.ProductOrTariffId.Equals(e.ProductOrTariffId)).Count > 0).ToList();
			SelectOrDeselectAll(idsNotList, true);

			FillListBox();
			FillRemovedTable();
		}

		public void OnDeSelectAllFav()
		{
			var idsfav = RemovedList.Where(x => x.ProductTypeId.Equals(view.ViewModel.SelectedProductTypeId)).Select(x => x).ToList();
			SelectOrDeselectAll(idsfav, false);

			var idsNotList = list.FindAll(e => idsfav.FindAll(x => x.ProductOrTariffId.Equals(e.ProductOrTariffId)).Count > 0).ToList();
			SelectOrDeselectAll(idsNotList, false);

			FillListBox();
			FillRemovedTable();
		}

		/// <summary>
		/// Checks all products of the selected company or country. Those not yet in the favourites
		/// set are appended as the same instances.
		/// </summary>
		public void OnSelectAll()
		{
			var tempList = list.Where(x => x.CompanyOrCountryId.Equals(view.ViewModel.SelectedCompanyOrCountry)).ToList();
			SelectOrDeselectAll(tempList, true);
			var newOnes = tempList.FindAll(e => RemovedList.FindAll(x=> x.ProductOrTariffId.Equals(e.ProductOrTariffId)).Count == 0);
			RemovedList.AddRange(newOnes);
			SelectOrDeselectAll(newOnes, true);
			FillListBox();
			FillRemovedTable();
		}

		public void OnDeSelectAll()
		{
			var tempList = list.Where(x => x.CompanyOrCountryId.Equals(view.ViewModel.SelectedCompanyOrCountry)).ToList();
			SelectOrDeselectAll(tempList, false);

			// Favourites matching these products by id are unchecked but stay in the set.
			var tList = RemovedList.FindAll(e => tempList.FindAll(x => x.ProductOrTariffId.Equals(e.ProductOrTariffId)).Count>0).ToList();
			SelectOrDeselectAll(tList, false);
			FillListBox();
			FillRemovedTable();
		}

		/// <summary>
		/// Unchecks the product in both lists by id. A product missing from either list is skipped,
		/// and nothing is removed from the favourites set.
		/// </summary>
		private void RemoveFavorite(Guid p)
		{
			var id = new Guid(p.ToString());
			var product = list.FirstOrDefault(x => x.ProductOrTariffId.Equals(id));
			if (product != null)
			{
				product.IsSelected = false;
			}
			product = RemovedList.FirstOrDefault(x => x.ProductOrTariffId.Equals(id));
			if (product != null)
			{
				product.IsSelected = false;
			}
			FillRemovedTable();
			FillListBox();
		}

		/// <summary>
		/// FillProductTable resets the selected company or country to that of the first product of
		/// the new type, so the company filter does not carry over.
		/// </summary>
		private void ProductTypeChanged()
		{
			selectedProductType = view.ViewModel.SelectedProductTypeId;
			FillProductTable();
			CheckCompanies();
			FillListBox();
			FillRemovedTable();
		}

		/// <summary>
		/// Rebuilds the dictionary as a new instance, inserting entries in ascending order of
		/// display name.
		/// </summary>
		private void UpdateDictionary()
		{
			view.ViewModel.CompaniesOrCountries = view.ViewModel.CompaniesOrCountries.OrderBy(kvp => kvp.Value).ToDictionary(kvp => kvp.Key, kvp => kvp.Value);
		}

		/// <summary>
		/// Only fills in a selection when none is set. With an empty product list the selection
		/// stays Guid.Empty, and the product grid then shows no rows.
		/// </summary>
		private void CheckCompanies()
		{
			if (view.ViewModel.SelectedCompanyOrCountry.Equals(Guid.Empty))
			{
				var data = list.FirstOrDefault();
				if (data != null)
				{
					view.ViewModel.SelectedCompanyOrCountry = data.CompanyOrCountryId;
				}
			}
		}

		/// <summary>
		/// Reloads products of the current type and rebuilds the company or country dictionary from
		/// them, adding each id once.
		/// </summary>
		private void FillProductTable()
		{
			list = DbService.GetAllDataSetsFromProductType(selectedProductType).Where(p => !p.Discontinued)
					 .OrderBy(p => p.CompanyOrCountryName).ThenBy(p => p.ProductOrTariffName).ToList();

			view.ViewModel.CompaniesOrCountries.Clear();
			foreach (var item in list)
			{
				// Stamping the type on each item lets type filters on the favourites set match
				// items that AddFavorite or OnSelectAll add from this list.
				item.ProductTypeId = selectedProductType;
				// Checked exactly when a favourite with the same product id exists, even if that
				// favourite is itself unchecked.
				item.IsSelected = RemovedList.FirstOrDefault(p => p.ProductOrTariffId.Equals(item.ProductOrTariffId)) != null;
				if (!view.ViewModel.CompaniesOrCountries.ContainsKey(item.CompanyOrCountryId))
				{
					view.ViewModel.CompaniesOrCountries.Add(item.CompanyOrCountryId, item.CompanyOrCountryName);
				}
			}
			var firstProduct = list.FirstOrDefault();
			ViewModel.SelectedCompanyOrCountry = firstProduct == null ? Guid.Empty : firstProduct.CompanyOrCountryId;
			// CheckType must run first, because SetLabelForCorC copies the label text it sets.
			CheckType();
			SetLabelForCorC();
			UpdateDictionary();
			FillListBox();
		}

		private void SetLabelForCorC()
		{
			DataColumn column = ViewModel.FavoritesTable.Columns["CompOrCountry"];
			column.Caption = ViewModel.CountryOrcompanyText;
		}

		/// <summary>
		/// All, production and demand tariff types are grouped by country; every other type is
		/// grouped by company.
		/// </summary>
		private void CheckType()
		{
			var type = ViewModel.SelectedProductTypeId;
			if (type.Equals(DBProductTypeInfo.AllTariffsId) ||
					 type.Equals(DBProductTypeInfo.ProductionTariffId) ||
					 type.Equals(DBProductTypeInfo.DemandTariffId))
			{
				ViewModel.CountryOrcompanyText = Main.Properties.Resources.RS_Land;
			}
			else
			{
				ViewModel.CountryOrcompanyText = Main.Properties.Resources.RS_Unternehmen;
			}
		}
	}
}
