/*
 * Presents a catalogue of products of one product type to an IProductView: a company tree with
 * Favorites, an optional Selection node and All companies, plus a DataTable of products filtered
 * by the chosen category, company and filter flags. The configuration object doubles as the
 * settings store; its filter flags, SelectionList and VisibleColumnList are read and written in
 * place. The constructor reads settings and builds columns and tree roots, and the view must be
 * assigned before Initialize, which fills the tree and table and pushes button states. Selection
 * changes run through the SelectedCompanyID and SelectedProductID setters, which reload data and
 * refresh view buttons, while New, Copy and Delete are refused unless
 * IConstraintManager.IsRegistered.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Data;
using QuareTix.Common;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main
{
    /// <summary>
    /// Presenter holding the current category, company and product selection for the product dialog
    /// and translating view actions into repository calls.
    /// </summary>
    class DBProductPresenter<T>
        : IProductPresenter
	{
		#region constants

		private const string COMPANY_ID = "CompanyID";
		private const string FAVORITEN_ID = "FavoritenID";
		private const string ROOT_ID = "RootID";
		private const string SELECTION_ID = "SelectionID";
		private const string TREE_NODE_ADAPTER = "TreeNodeAdpter";
		private const string NAME = "Name";
		private const string ID = "ID";
		/// <summary>
		/// Column name of the checkbox column and the value stored for it in both visible-column
		/// dictionaries; FillDataTableWithResultList writes to this column only when ShowSelection
		/// is on.
		/// </summary>
		private const string ISFAVORITE_DS = "IsFavoriteDS";
		/// <summary>
		/// AddCompanyToCategory and RemoveCompanyFromCategory read the ID constant as a column
		/// name, so the repository field info must contain a field named ID or those calls throw.
		/// </summary>
		private const string SELECTION_DS = "SelectionDS";

		#endregion

		#region Constructor

		[MethodImpl(MethodImplOptions.NoInlining)]
		public DBProductPresenter(DBProductPresenterConfiguration configuration)
		{
			// Order matters here: setConfiguration must run before the first settings() call, and
			// createTreeViewDataTableColumns must run before anything touches _treeNodeAdpter.
			_notToDeleteProductList = new List<Guid>();
			_productDataTable = new DataTable();
			_defaultVisibleColumnsDictionary = new Dictionary<Guid, string>();

			_allVisibleColumnsDictionary = new Dictionary<Guid, string>();
			_captionFavoriten = Resources.RS_Favoriten;
			_captionAuswahl = Resources.RS_Auswahl;
            _captionUnternehmen = Resources.RS_AlleUnternehmen;
            _captionNichtLieferbareProdukte = Resources.RS_NichtLieferbareProdukte;
            // Fixed key for the selection column in the visible-column dictionaries, kept apart
            // from the field IDs returned by GetFieldInfo.
            _defaultCategoryId = new Guid("{D1E4B72A-3E1E-442d-8A29-7BD59C8D17D4}");

			_ownProducts = Resources.RS_EigeneProdukte;

			// The presenter starts in the Favorites category until a tree node is selected.
			SelectedCategory = CategoryTypes.Favorites.ToString();
            setConfiguration(configuration);

			_onlyCecCertifiedProducts = settings().CrcSelected;
			_onlyUserDefinied = settings().UserDefinedSelected;
			_withNotAvailableProducts = settings().WithNotAvailableSelected;

			_notToDeleteProductList.AddRange(configuration.NotToDeleteProductList);
			_productTypeId = configuration.ProductTypeId;
			_iProductRepository = configuration.IProductRepository;
			_idbViewLoader = configuration.IdbViewLoader;
			_selectedProduct = configuration.SelectedProduct;

			_companyList = _iProductRepository.GetAllCompaniesForProductType(false, false);
			createTreeViewDataTableColumns();
			// A null constraint item makes CanNewProduct and CanSelectUserCreated return true.
			ProductSelectionConstraint = configuration.IConstraintManager.GetItem(_productTypeId);
            
			var fieldInfoList = _iProductRepository.GetFieldInfo();

			// With ShowSelection on, the selection column is added first, so it heads both
			// dictionaries.
			if (settings().ShowSelection)
			{
				_allVisibleColumnsDictionary.Add(_defaultCategoryId, SELECTION_DS);
				_defaultVisibleColumnsDictionary.Add(_defaultCategoryId, SELECTION_DS);
			}

			var visibleColumnList = settings().VisibleColumnList;

			// The full list gets every field the user may view; the default list gets fields shown
			// by default or saved earlier. Dictionary.Add throws if GetFieldInfo repeats a field
			// Id.
			foreach (var fieldInfo in fieldInfoList)
			{
                if (fieldInfo.CanUserViewField)
				    _allVisibleColumnsDictionary.Add(fieldInfo.Id, fieldInfo.FieldName);

				if (fieldInfo.ShowAsDefault || visibleColumnList.Contains(fieldInfo.Id))
					_defaultVisibleColumnsDictionary.Add(fieldInfo.Id, fieldInfo.FieldName);
			}
			// A non-empty saved list overrides the defaults: entries not saved are dropped, except
			// the selection column. Example: A is default and B is saved, so the loop yields {A,
			// B} and A is then removed, leaving {B}. ToArray takes a snapshot because removing
			// from a dictionary while enumerating it throws.
			if (visibleColumnList.Count>0)
			{
				foreach (var item in _defaultVisibleColumnsDictionary.ToArray())
				{
					if (_defaultCategoryId.Equals(item.Key))
						continue;
					if (!visibleColumnList.Contains(item.Key))
						_defaultVisibleColumnsDictionary.Remove(item.Key);
				}
			}


			createDataTableColumnsForDetailView();

			// Runs through the setter while _iView is still null, so it only loads _product and
			// its company and updates no buttons.
			SelectedProductID = configuration.SelectedProduct;
        }

		#endregion

		#region IProductPresenter Members

		public bool AddCompanyToSelectionListVisible
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return settings().ShowSelection; }
		}


		public Dictionary<Guid, string> AllVisibleColumnsDict
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _allVisibleColumnsDictionary; }
		}

		public bool CanAddCompanyToFavorites
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
		     return !_selectedCompanyID.Equals(Guid.Empty) && !_iProductRepository.IsCompanyInFavorites(_selectedCompanyID);
		}
		}

		public bool CanAddCompanyToSelectionList
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
			{
				// In the Favorites category adding is always allowed; otherwise a company must be
				// selected and none of its products may already be in SelectionList.
				if (CategoryTypes.Favorites.ToString().Equals(SelectedCategory))
					return true;
				return !_selectedCompanyID.Equals(Guid.Empty) && !CanRemoveCompanyFromSelectionList;
			}
		}

		public bool CanAddProductToFavorites
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
				return !_selectedProductID.Equals(Guid.Empty) && !_iProductRepository.IsProductInFavorites(_selectedProductID);
		}
		}

		public bool CanChangeProductSelection
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _productDataTable.Rows.Count > 0; }
		}

		public bool CanCopyProduct
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _product != null && CanNewProduct; }
		}

		public bool CanDeleteProduct
		{
			// Only user-defined products outside the protected list can be deleted; a null
			// IsUserDefined converts to false.
			[MethodImpl(MethodImplOptions.NoInlining)]
			get	{return !_selectedProductID.Equals(Guid.Empty)
            && _product != null && Convert.ToBoolean(_product.IsUserDefined)
            && !_notToDeleteProductList.Contains(_selectedProductID);
        }
        }

		public bool CanEditProduct
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
                return !_selectedProductID.Equals(Guid.Empty);
        }
        }

        public bool CanNewProduct
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
                if (_productSelectionConstraint == null)
            return true;
                // Creating products is switched off when the constraint lists the GUI id
                // "Product.NewProduct".
                return !_productSelectionConstraint.DisabledGuiIDList.Exists((a) => a.Equals("Product.NewProduct"));
		}
        }

		public bool CanOk
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
            // In selection mode OK needs at least one ID in SelectionList; otherwise it needs a
            // selected product.
            if (settings().ShowSelection)
                return settings().SelectionList.Count != 0;
            else
                return !_selectedProductID.Equals(Guid.Empty);
		}
        }
		public bool CanRemoveCompanyFromFavorites
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
			return !_selectedCompanyID.Equals(Guid.Empty) && _iProductRepository.IsCompanyInFavorites(_selectedCompanyID);
		}
		}

		public bool CanRemoveCompanyFromSelectionList
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
			{
                if (settings().SelectionList == null)
            return false;
                if (Guid.Empty.Equals(_selectedCompanyID))
            return false;
                // Queries the repository for the selected company's products with the current
                // user-defined and not-available flags on every read, and is true if any of them
                // is in SelectionList.
                return _iProductRepository.GetEntities(false, _selectedCompanyID, _onlyUserDefinied, _withNotAvailableProducts,
                                                       getExtensionSelection()).Exists(pr => settings().SelectionList.Exists(id => id.Equals(pr.ID)));
		}
		}

		public bool CanRemoveProductFromFavorites
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
                return !_selectedProductID.Equals(Guid.Empty) && _iProductRepository.IsProductInFavorites(_selectedProductID);
		}
		}

		public bool CanSelectUserCreated
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get
		{
                if (_productSelectionConstraint == null)
            return true;
                // Choosing user-created products is switched off when the constraint lists
                // "Product.ProductSelection.IsUserDefinded".
                return !_productSelectionConstraint.DisabledGuiIDList.Exists(a => a.Equals("Product.ProductSelection.IsUserDefinded"));
		}
        }

		public bool CanShowProductSelection
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return settings().ShowSelection; }
		}

		public bool CanShowProductType
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return false; }
		}

		public string CaptionText
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return DBProductTypeInfo.ProductNameForProductType(_productTypeId); }
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		public void TreeViewItemSelected(object sender, object treeItem)
		{
			// The category is set before the company because the SelectedCompanyID setter reloads
			// the table using the current category. Root nodes carry Guid.Empty as Id, so
			// selecting one clears the company.
			if (treeItem == null)
				return;
			var node = treeItem as TreeViewItemViewModel;
			SelectedCategory = node.Tag.ToString();
			SelectedCompanyID = new Guid(node.Id.ToString());
		}

		public IProductView IProductView
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _iView; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { _iView = value; }
		}
		public bool OnlyCecCertifiedProducts
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _onlyCecCertifiedProducts; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set
			{
				// Persists the flag to settings, then rebuilds the tree and then the table.
				settings().CrcSelected = value;
			_onlyCecCertifiedProducts = value;
				updateCompanyTree();
				updateProductTable();
			}
		}

		public bool OnlyUserDefinied
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _onlyUserDefinied; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set
			{
			_onlyUserDefinied = value;
				updateCompanyTree();
				updateProductTable();
				// After the rebuild the current product and its company are selected again in the
				// view so the user keeps their place.
				if (_iView != null && _product != null)
				{
                    _iView.SelectProduct(_product.ID);
					_iView.SelectCompany(_product._Company.ID);
				}
				settings().UserDefinedSelected = value;
			}
		}

		public bool NotSelectedByProductInList
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _notSelectedByProductInList; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { _notSelectedByProductInList = value; }
		}

		private IProduct _product;

		public IProduct SelectedProduct
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _product; }
		}

		public bool RemoveCompanyFromSelectionListVisible
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return settings().ShowSelection; }
		}

		public Guid SelectedCompanyID
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _selectedCompanyID; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set
		{
			// Stores the company, refreshes the company favorite button, then reloads the table
			// for the new company.
			_selectedCompanyID = value;
				if (_iView != null)
				{
					_iView.UpdateCompanyFavoritesBtnStatus();
				}
				updateProductTable();
                // If no product is loaded or it belongs to another company, the product selection
                // is cleared through the setter so that the view buttons follow.
                if (_product == null || !_selectedCompanyID.Equals(_product._Company.ID))
            {
                    SelectedProductID = Guid.Empty;
                }
            }
        }

		public Guid SelectedProductID
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _selectedProductID; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set
		{
                // A non-empty ID loads the product and adopts its company through the field, not
                // the property, so the table is not reloaded here. If the repository returns null,
                // _product becomes null while the ID and company stay as they were.
                _selectedProductID = value;
                if (!_selectedProductID.Equals(Guid.Empty))
            {
                _product = _iProductRepository.GetEntityFromID(_selectedProductID);
                if (_product != null)
                {
                        _selectedCompanyID = _product._Company.ID;
                }
            }
            else
                _product = null;
				// Each button state is recomputed from the new _product and IDs.
				if (_iView != null)
				{
					_iView.UpdateDeleteProductBtnStatus();
					_iView.UpdateProductFavoritesBtnStatus();
					_iView.UpdateEditProductBtnStatus();
					_iView.UdateCopyProductBtnStatus();
					_iView.OKBtnEnabled = CanOk;
					_iView.DeleteBtnEnabled = CanDeleteProduct;
				}
			}
		}

		public bool ShowProductSelectionAsNode
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get;
			[MethodImpl(MethodImplOptions.NoInlining)]
			set;
		}

		public Dictionary<Guid, string> VisibleColumnsDict
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _defaultVisibleColumnsDictionary; }
		}

		public bool WithNotAvailableProducts
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _withNotAvailableProducts; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set
		{
			_withNotAvailableProducts = value;
				// Only the table is reloaded; the company tree is left as it is.
				updateProductTable();
				settings().WithNotAvailableSelected = value;
			}
		}

		#endregion

	    private IConstraintManagerItem _productSelectionConstraint;
		/// <summary>
		/// Configuration object used as the settings store; its lists are changed in place, so
		/// callers holding the same instance see the changes.
		/// </summary>
		private DBProductPresenterConfiguration _settings;
		private string _selectedCategory;

		public IConstraintManagerItem ProductSelectionConstraint
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _productSelectionConstraint; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { _productSelectionConstraint = value; }
		}

        private void setConfiguration(DBProductPresenterConfiguration a)
        {
            _settings = a;
        }

        DBProductPresenterConfiguration settings()
        {
            return _settings;
        }

		private string SelectedCategory
		{
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return _selectedCategory; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { _selectedCategory = value; }
		}

		public void AddCompanyToCategory()
		{
			// Collects every product row currently shown in the table, skips IDs already selected
			// and appends the rest. Example: rows {a, b, c} with SelectionList {b} append a and c,
			// giving {b, a, c}. The table reload then refreshes the checkbox column.
			var productIDList = new List<Guid>();
			for (int i = 0; i < _productDataTable.Rows.Count; i++)
			{
				productIDList.Add(new Guid(_productDataTable.Rows[i][ID].ToString()));
			}
			productIDList.RemoveAll(a => settings().SelectionList.Exists(id => id.Equals(a))); ;

			settings().SelectionList.AddRange(productIDList);

			updateProductTable();
			_iView.OKBtnEnabled = CanOk;
		}

		public void AddCompanyToFavorites()
		{
			if (!_selectedCompanyID.Equals(Guid.Empty))
			{
				_iProductRepository.AddCompanyToFavorites(_selectedCompanyID);
			}
			if (_iView != null)
			{
				_iView.UpdateCompanyFavoritesBtnStatus();
			}
			// The tree is rebuilt, so the company is selected again afterwards.
			updateCompanyTree();
			_iView.SelectCompany(_selectedCompanyID);
		}

		public void AddProductToFavorites()
		{
			// Adding a product favorite needs both the product and its company.
			if (!_selectedProductID.Equals(Guid.Empty) && _selectedCompanyID!= Guid.Empty)
			{
                _iProductRepository.AddProductToFavorites(_selectedCompanyID, _selectedProductID);
			}
			if (_iView != null)
			{
				_iView.UpdateProductFavoritesBtnStatus();
			}
			updateCompanyTree();
			_iView.SelectCompany(_selectedCompanyID);
		}

		public void AddSelectedProductToSelectionList()
		{
			// _product must be non-null here; products already in SelectionList are not added
			// again.
			if (_product.ID.Equals(Guid.Empty))
				return;
			if (settings().SelectionList.Exists((id) => _product.ID.Equals(id)))
				return;

			if (!settings().SelectionList.Exists(id => _product.ID.Equals(id)))
				settings().SelectionList.Add(_product.ID);
			_iView.OKBtnEnabled = CanOk;
		}

		public void CopyProduct()
		{
			// Disabled unless the installation is registered.
			if (!settings().IConstraintManager.IsRegistered)
			{
				_iView.ShowMessage(Resources.rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar);
				return;
                }
			// The copy becomes the current product and is added to its company's favorites; the
			// fields are set directly, so no button updates happen until editing ends.
			_product = _iProductRepository.CopyProduct(_product);
            _iProductRepository.AddProductToFavorites(_product._Company.ID, _product.ID);
			_selectedProductID = _product.ID;
			_selectedCompanyID = this._product._Company.ID;

			// EditProduct returns 1 when the edit view is accepted. Otherwise the copy is deleted,
			// which relies on _product still pointing at it, and the selection goes back to the
			// product the presenter was opened with.
			if (EditProduct(true) == 1)
			{
				updateProductTable();
				updateCompanyTree();
				_iView.SelectProduct(this._product.ID);
			}
			else
			{
				DeleteProduct();
				SelectedProductID = settings().SelectedProduct;

				_iView.UpdateCompanyCategoryBtnStatus();
				_iView.UdateCopyProductBtnStatus();
			}

		}

		public void DeleteProduct()
		{
			if (!settings().IConstraintManager.IsRegistered)
			{
				_iView.ShowMessage(Resources.rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar);
				return;
			}
			if (_product != null)
			{
				// The deletion is committed at once through the repository, then the selection is
				// cleared and the table reloaded.
				_iProductRepository.DeleteEntityAndCommit(_product);
				_product = null;
			}
			_selectedProductID = Guid.Empty;
			updateProductTable();

			if (_iView != null)
			{
				_iView.UpdateDeleteProductBtnStatus();
				_iView.OKBtnEnabled = CanOk;
			}
		}

		public void FilterProduct(string text)
		{
            // Runs a text search across the repository and ignores the category and company
            // filters. The view's company selection is cleared, while _selectedCompanyID keeps its
            // value.
            var list = _iProductRepository.GetEntities(false, text);

            FillDataTableWithResultList(list);

			_iView.SelectCompany(Guid.Empty);
		}

		public TreeNodeAdapter GetTreeNodeAdpterFromCaption(string caption)
		{
			// First throws InvalidOperationException when no adapter has the given caption;
			// captions come from the resource strings in treeNodeAdpterList.
			return treeNodeAdpterList().First(item => item.Caption.Equals(caption));
		}

		public void Initialize()
		{
            Stopwatch watch = new Stopwatch();
            watch.Start();
			// The tree is filled before the table, and the table is then bound to the view;
			// IProductView is dereferenced without a check, so it must already be set.
			updateCompanyTree();
            watch.Stop();
            long t = watch.ElapsedMilliseconds;
			updateProductTable();

			IProductView.ProductTable = _productDataTable;

			// Selects the company first and then the product, so that the product row can be found
			// in the view.
			if (_product != null)
			{
				IProductView.SelectCompany(_product._Company.ID);
			}

			if (_iView != null && _product != null)
                _iView.SelectProduct(_product.ID);
			if (settings().ShowSelection)
			{
				// Column 0 is the boolean selection column, because
				// createDataTableColumnsForDetailView adds it before the field columns.
				_iView.SetGridColumnEditor(0);
			}

			var constraintItem = settings().IConstraintManager.GetItem(_productTypeId);

			IProductView.UpdateDeleteProductBtnStatus();
			IProductView.UpdateProductFavoritesBtnStatus();
			IProductView.UpdateCompanyFavoritesBtnStatus();
			IProductView.UdateCopyProductBtnStatus();
			_iView.UpdateNewProductBtnStatus();
			_iView.CrcVisible = _onlyCecCertifiedProducts;
			_iView.WithNotAvailableSelected = _withNotAvailableProducts;
			_iView.UserDefinedSelected = _onlyUserDefinied;
			_iView.OKBtnEnabled = CanOk;
		}

		public void NewProduct()
		{
			if (!settings().IConstraintManager.IsRegistered)
			{
				_iView.ShowMessage(Resources.rs_DieseFunktionIstInDerDemoversionNichtVerfuegbar);
                                return;
            }
			// The repository creates the product under the selected company; it becomes current
			// and is added to favorites before the edit view opens, and it is deleted again if the
			// edit is not accepted.
			_product = _iProductRepository.NewProduct(_selectedCompanyID);
			_iProductRepository.AddProductToFavorites(_product._Company.ID, _product.ID);
			_selectedProductID = _product.ID;
			_selectedCompanyID = _product._Company.ID;
            if (EditProduct(true) == 1)
            {
                // The wait cursor is reset in finally even if a reload throws.
                try
			{
					Cursor.Current = Cursors.WaitCursor;
					updateProductTable();
					updateCompanyTree();
				}
				finally
				{
					Cursor.Current = Cursors.Default;
                }
            }
            else
            {
                DeleteProduct();
            }


		}

		public void OnCancel()
		{
			// Reloads only _product from the ID the presenter was opened with; _selectedProductID
			// and _selectedCompanyID keep their values.
			_product = _iProductRepository.GetEntityFromID(_selectedProduct);
		}

		public void OnOk()
        {
            if (settings().ShowSelection)
            {
                // Reloads the selected products and keeps only those that pass the repository's
                // EnhancedConstraints predicate. IDs the repository does not return are dropped,
                // and the list is replaced in place in the result's order.
                var productList = _iProductRepository.GetEntityFromIDList(settings().SelectionList).
                    Where(_iProductRepository.EnhancedConstraints);
                 List<Guid> result = productList.Select(a => a.ID).ToList();
			settings().SelectionList.Clear();
                settings().SelectionList.AddRange(result);
            }
		}

		#region Private functions

		public void RemoveCompanyFromCategory()
		{
			// Removes the IDs of all rows currently in the table from SelectionList, whatever
			// filter produced those rows.
			var productIDList = new List<Guid>();
			for (int i = 0; i < _productDataTable.Rows.Count; i++)
			{
				productIDList.Add(new Guid(_productDataTable.Rows[i][ID].ToString()));
			}
			settings().SelectionList.RemoveAll(id => productIDList.Contains(id));

			updateProductTable();
			_iView.OKBtnEnabled = CanOk;
		}

		public void RemoveCompanyFromFavorites()
		{
			if (!_selectedCompanyID.Equals(Guid.Empty))
			{
                _iProductRepository.RemoveCompanyFromFavorites(_selectedCompanyID);
			}

			// The tree and table are reloaded before the selection fields are cleared, and the
			// fields are cleared only when a view is attached; _product is left unchanged.
			updateCompanyTree();
			updateProductTable();
			if (_iView != null)
			{
                _selectedCompanyID = Guid.Empty;
                _selectedProductID = Guid.Empty;

				_iView.UpdateCompanyFavoritesBtnStatus();
				_iView.UpdateProductFavoritesBtnStatus();
				_iView.UdateCopyProductBtnStatus();
				_iView.UpdateNewProductBtnStatus();
				_iView.UpdateDeleteProductBtnStatus();
				_iView.UpdateEditProductBtnStatus();
			}
		}

		public void RemoveProductFromFavorites()
		{
			if (!_selectedProductID.Equals(Guid.Empty) && !_selectedCompanyID.Equals(Guid.Empty))
			{
				_iProductRepository.RemoveProductFromFavorites(_selectedCompanyID, _selectedProductID);
			}

			// Here the selection fields are cleared before the reload, so updateProductTable
			// queries with Guid.Empty as company.
			_selectedCompanyID = Guid.Empty;
			_selectedProductID = Guid.Empty;
			if (_iView != null)
			{
				_iView.UpdateProductFavoritesBtnStatus();
				_iView.UdateCopyProductBtnStatus();
				_iView.UpdateNewProductBtnStatus();
				_iView.UpdateDeleteProductBtnStatus();
				_iView.UpdateEditProductBtnStatus();
			}

			updateProductTable();
			updateCompanyTree();
		}

		public void RemoveSelectedProductFromSelectionList()
		{
			// Checks the ID but removes _product.ID, so _product must be loaded whenever the ID is
			// set. List.Remove drops only the first occurrence, which is enough because the add
			// methods never insert duplicates.
			if (_selectedProductID.Equals(Guid.Empty))
				return;
			if (!settings().SelectionList.Exists((id) => id.Equals(_product.ID)))
				return;
			settings().SelectionList.Remove(_product.ID);
			_iView.OKBtnEnabled = CanOk;
		}

		public void SaveVisibleColumns(List<string> columns)
		{
			settings().VisibleColumnList.Clear();
			foreach (var caption in columns)
			{
				// Captions are matched against the dictionary values, which hold field names. An
				// unmatched caption gives a default pair, so Guid.Empty is saved; for example
				// ["Name", "Foo"] with Foo unknown stores Name's ID and Guid.Empty.
				var kv = _allVisibleColumnsDictionary.FirstOrDefault(kV => kV.Value.Equals(caption));
				settings().VisibleColumnList.Add(kv.Key);
			}
		}

		public void ShowSelectedProduct()
		{
            // Opens the product view without detail editing and ignores the result; an accepted
            // result still reloads the table inside EditProduct.
            EditProduct(false);
		}

		private void createDataTableColumnsForDetailView()
		{
			var fieldInfo = _iProductRepository.GetFieldInfo();
			DataColumn column = null;
			if (settings().ShowSelection)
			{
				column = _productDataTable.Columns.Add(SELECTION_DS, typeof(bool));
				column.Caption = Resources.RS_Auswahl;
			}

			foreach (var field in fieldInfo)
			{
				Type type;
				// Boolean fields get string columns because FillDataTableWithResultList writes
				// yes/no text into them; a null FieldType also falls back to string.
				if (field.FieldType != null && typeof(bool) != field.FieldType)
					type = field.FieldType;
				else
					type = typeof(string);

				column = _productDataTable.Columns.Add(field.FieldName, type);
				column.Caption = field.FieldDescriptionWithUnit;
			}
		}

		private void createTreeViewDataTableColumns()
		{
			// Tree selections call TreeViewItemSelected. Root nodes are added as Favorites, then
			// Selection when ShowSelection is on, then All companies, each with Guid.Empty as Id.
			_treeNodeAdpter = new DBProductViewModel();
			_treeNodeAdpter.OnTreeViewItemSelect = TreeViewItemSelected;

            var favoritenNode = new TreeViewItemViewModel
                                  {
                                      Caption = _captionFavoriten,
                                      Id = Guid.Empty,
                                      Picture = Images.favoriten,
                                      Tag = CategoryTypes.Favorites
                                  };
            _treeNodeAdpter.TreeViewViewModel.Add(favoritenNode);
            if (settings().ShowSelection)
            {
                var selectionNode = new TreeViewItemViewModel
                                     {
                                         Caption = _captionAuswahl,                                         
                                         Id = Guid.Empty,
                                         Picture = Images.auswahl,
                                         Tag = CategoryTypes.Selection
                                     };
                _treeNodeAdpter.TreeViewViewModel.Add(selectionNode);
            }

            var unternehmenNode = new TreeViewItemViewModel
                                   {
                                       Caption = _captionUnternehmen,
                                       Id = Guid.Empty,
                                       Picture = Images.unternehmen,
                                       Tag = CategoryTypes.AllCategories
                                   };
            _treeNodeAdpter.TreeViewViewModel.Add(unternehmenNode);
		}

		private void updateCompanyTree()
		{
            var start = Environment.TickCount;
            List<IDBCompany> list;
            // The country filter comes from the tree view model, and the company list uses the
            // current user-defined flag.
            list = _iProductRepository.GetAllCompaniesForProductType(false, _onlyUserDefinied, getExtensionSelection(), _treeNodeAdpter.SelectedCountryId);
            var diff = Environment.TickCount - start;

			FillFavoriteTreeView(list);
		}

		private void FillFavoriteTreeView(List<IDBCompany> list)
		{
			// Both roots exist because createTreeViewDataTableColumns always adds them; their
			// children are cleared before refilling.
			var allCompaniesNode = _treeNodeAdpter.TreeViewViewModel.FirstOrDefault(item => item.Tag.ToString().Equals(CategoryTypes.AllCategories.ToString()));
			var favoritesNode = _treeNodeAdpter.TreeViewViewModel.FirstOrDefault(item => item.Tag.ToString().Equals(CategoryTypes.Favorites.ToString()));
			favoritesNode.Childs.Clear();
			allCompaniesNode.Childs.Clear();

			foreach (var company in list)
			{
				// Each company goes under All companies. Favorites also get a copy tagged
				// Favorites, so clicking it switches the category to Favorites, and
				// IsCompanyInFavorites is queried once per company.
				var companyNode = new TreeViewItemViewModel
				                      {
				                          Caption = company.Name,
				                          Picture = Images.unternehmen,
				                          Id = company.ID,
				                          Tag = CategoryTypes.AllCategories
				                      };
				allCompaniesNode.Childs.Add(companyNode);
				if (_iProductRepository.IsCompanyInFavorites(company.ID))
				{
					favoritesNode.Childs.Add(new TreeViewItemViewModel
					                             {
					                                 Caption = company.Name,
					                                 Picture = Images.unternehmen,
					                                 Id = company.ID,
					                                 Tag = CategoryTypes.Favorites
					                             });
				}
			}

			// The rebuilt view model is handed to the view, which is then asked to redraw the
			// tree.
			IProductView.TreeViewItemViewModel = _treeNodeAdpter;
			IProductView.FillTreeView();
		}

		private Guid[] getExtensionSelection()
		{
			return null;
		}

		private void updateProductTable()
		{
            var watch = new Stopwatch();
			watch.Start();
			// The Available category forces not-available products into the query, and
			// FilterProductListOnSelectedCategory then drops the available ones, so that category
			// lists only products whose IsAvailable is false or null.
			var withNotAvailableProducts = _withNotAvailableProducts || CategoryTypes.Available.ToString().Equals(_selectedCategory);
			var favoritesSelected = CategoryTypes.Favorites.ToString().Equals(_selectedCategory);

			var list = _iProductRepository.GetEntities(favoritesSelected, _selectedCompanyID, _onlyUserDefinied, withNotAvailableProducts, getExtensionSelection());

			watch.Stop();
			long el = watch.ElapsedMilliseconds;

			FilterProductListOnSelectedCategory(list);
			FillDataTableWithResultList(list);
            if (list.Count() == 0)
            {
                // An empty result clears only the ID; _product and the view buttons are left
                // untouched.
                _selectedProductID = Guid.Empty;
            }
		}

		private void FillDataTableWithResultList(List<IProduct> list)
		{
			// Rows are cleared and refilled in the same DataTable instance, which Initialize hands
			// to the view.
			_productDataTable.Rows.Clear();
			var fieldInfoList = _iProductRepository.GetFieldInfo();


			foreach (var prod in list)
			{
				var row = _productDataTable.NewRow();
				if (settings().ShowSelection)
				{
					var isChecked = settings().SelectionList.Exists(id => id.Equals(prod.ID));
					row[SELECTION_DS] = isChecked;
				}

				foreach (var fieldInfo in fieldInfoList)
				{
					// Values are read by reflection, so every field name must be a public property
					// of the object returned by GetObject.
					var propertyInfo = prod.GetObject().GetType().GetProperty(fieldInfo.FieldName);
					var val = propertyInfo.GetValue(prod.GetObject(), null);

					if (fieldInfo.FieldType == typeof(double))
					{
						double valD = Convert.ToDouble(val);
						// The decimal count is the length of the text after the first dot in the
						// mask: "0.000" gives 3, and "0" gives 0. The value is multiplied by
						// FieldFaktor and then rounded to that count.
						var info = fieldInfo.FieldMask.Split('.');
						int decimalCount = 0;
						if (info.Count() > 1)
							decimalCount = info[1].Length;

						valD = (valD * fieldInfo.FieldFaktor).Round(decimalCount);
						val = valD;
					}

					if (fieldInfo.FieldType == typeof(bool))
					{
						val = ((bool)val).ToYesNoString();
					}

					// Null values are stored as DBNull, because a DataRow does not accept null.
					if (val == null)
						row[fieldInfo.FieldName] = DBNull.Value;
					else
						row[fieldInfo.FieldName] = val;
				}

				_productDataTable.Rows.Add(row);
			}
		}

		private List<TreeNodeAdapter> treeNodeAdpterList()
		{
			// Built on first use and cached, in the order Selection, Favorites, UserDefined,
			// Available, All companies.
			if (_treeNodeAdpterList == null)
			{
				_treeNodeAdpterList = new List<TreeNodeAdapter>();

                var value = new TreeNodeAdapter
                                {
                                    Category = CategoryTypes.Selection,
                                    Caption = Resources.RS_Auswahl,
                                    Picture = Images.auswahl
                                };
			    _treeNodeAdpterList.Add(value);
                value = new TreeNodeAdapter
                            {
                                Category = CategoryTypes.Favorites,
                                Caption = Resources.RS_Favoriten,
                                Picture = Images.favoriten
                            };
			    _treeNodeAdpterList.Add(value);
                value = new TreeNodeAdapter
                            {
                                Category = CategoryTypes.UserDefined,
                                Caption = Resources.RS_EigeneProdukte,
                                Picture = Images.NotDefined
                            };
			    _treeNodeAdpterList.Add(value);
                value = new TreeNodeAdapter
                            {
                                Category = CategoryTypes.Available,
                                Caption = Resources.RS_NichtLieferbareProdukte,
                                Picture = Images.auswahl
                            };
			    _treeNodeAdpterList.Add(value);
                value = new TreeNodeAdapter
                            {
                                Category = CategoryTypes.AllCategories,
                                Caption = Resources.RS_AlleUnternehmen,
                                Picture = Images.unternehmen
                            };
			    _treeNodeAdpterList.Add(value);
			}

			return _treeNodeAdpterList;
		}


        private void FilterProductListOnSelectedCategory(List<IProduct> list)
		{
			// Changes the list in place. For Selection, only products whose ID is in SelectionList
			// are kept.
			if (CategoryTypes.Available.ToString().Equals(_selectedCategory))
				list.RemoveAll(a => a.IsAvailable.HasValue && a.IsAvailable.Value);
			if (CategoryTypes.Selection.ToString().Equals(_selectedCategory))
				list.RemoveAll(p => settings().SelectionList.Exists(pr => pr.Equals(p.ID)) == false);
		}


		private int EditProduct(bool editDetails = false)
		{
            // Returns -1 without opening any view when no product is loaded or no product ID is
            // selected.
            if (_product == null)
                return -1;
			if (_selectedProductID.Equals(Guid.Empty))
            {
                return -1;
            }
			// The third argument is true only when the product is not user-defined and the
			// installation is registered.
			var result = _idbViewLoader.LoadProductEditView(_productTypeId, _product.ID,
                (!_product.IsUserDefined.Value && (settings().IConstraintManager.IsRegistered)), editDetails);
			if (result == 1)
			{
				try
				{
					Cursor.Current = Cursors.WaitCursor;
                // Reloads the saved product. The old company is captured before the
                // SelectedProductID setter overwrites _selectedCompanyID with the product's
                // company.
                _product = _iProductRepository.GetEntityFromID(_product.ID);
				    var oldCompanyID = _selectedCompanyID;
                SelectedProductID = this._product.ID;

				updateProductTable();

                // If editing moved the product to another company, its favorite entry moves too.
                // The tree is rebuilt, and setting SelectedCompanyID keeps the product because the
                // companies now match. The early return still runs the finally block.
                if (!oldCompanyID.Equals(_product._Company.ID))
                    {
                        _iProductRepository.RemoveProductFromFavorites(oldCompanyID, _selectedProductID);
                      _iProductRepository.AddProductToFavorites(_product._Company.ID, _selectedProductID);
                    updateCompanyTree();
                    SelectedCompanyID = _product._Company.ID;
                    _iView.SelectCompany(_selectedCompanyID);
                        return result;
                }
				    _iView.SelectProduct(_selectedProductID);
				}
				finally
				{
					Cursor.Current = Cursors.Default;
				}
			}
			return result;
		}

        #endregion

        private DBProductViewModel _treeNodeAdpter;
		private readonly IDbViewLoader _idbViewLoader;
		/// <summary>
		/// ID of the product the presenter was opened with; OnCancel returns to it, and CopyProduct
		/// returns to it when editing is cancelled.
		/// </summary>
		private readonly Guid _selectedProduct;
		/// <summary>
		/// Product IDs that CanDeleteProduct refuses to allow deleting, copied from the
		/// configuration.
		/// </summary>
		private readonly List<Guid> _notToDeleteProductList;
		/// <summary>
		/// Readonly and never replaced, only refilled.
		/// </summary>
		private readonly DataTable _productDataTable;
		private readonly Guid _productTypeId;
		private readonly Dictionary<Guid, string> _defaultVisibleColumnsDictionary;
		private readonly Dictionary<Guid, string> _allVisibleColumnsDictionary;
		private readonly string _captionFavoriten;
		private readonly string _captionAuswahl;
		private readonly string _captionUnternehmen;
        private readonly string _captionNichtLieferbareProdukte;
        private readonly Guid _defaultCategoryId;
		private readonly string _ownProducts;
        private readonly IProductRepository _iProductRepository;
		/// <summary>
		/// Lazily filled cache behind treeNodeAdpterList.
		/// </summary>
		private List<TreeNodeAdapter> _treeNodeAdpterList;
        private List<IDBCompany> _companyList;

		private IProductView _iView;
		private bool _onlyCecCertifiedProducts;
		private bool _onlyUserDefinied;
		private bool _withNotAvailableProducts;
        /// <summary>
        /// Company and product IDs, with Guid.Empty meaning nothing is selected; several methods
        /// write these fields directly to skip the setters' reloads and view updates.
        /// </summary>
        private Guid _selectedCompanyID;
        private Guid _selectedProductID;
		private bool _notSelectedByProductInList;
	}
}
