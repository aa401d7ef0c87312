/*
 * Holds the state behind a favorites configuration screen: lookup dictionaries of product types
 * and of companies or countries keyed by Guid, two DataTables for the available products or
 * tariffs and for the favorites, the current selections, a tree view model and a set of command
 * slots. The class has no logic of its own, so outside code fills, reads and wires every member,
 * including every command.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Windows;
using System.Windows.Input;
using ICommand = System.Windows.Input.ICommand;

namespace QuareTix.PV.ViewModels
{
    public class DbConfigureFavoritesViewModel
    {
        /// <summary>
        /// Unlike the company or country selection, this selection is a public field with no
        /// property wrapper.
        /// </summary>
        public Guid SelectedProductTypeId;
        private string _countryOrcompanyText;
        private Dictionary<Guid, string> _productTypes;
        private Dictionary<Guid, string> _companiesOrCountries;
        private DataTable _productOrTarifsTable;
        private DataTable _favoritesTable;
        /// <summary>
        /// No command field is assigned in this class, so each stays null until outside code sets
        /// the matching property.
        /// </summary>
        private ICommand _onAddFavorite;
        private ICommand _onCompanyOrTarifChange;
        private ICommand _onOk;
        private ICommand _onRemoveFavorite;
        private ICommand _onSelectAllFav;
        private ICommand _onDeSelectAllFav;
        private ICommand _onSelectAll;
        private ICommand _onDeSelectAll;
        private ICommand _onProductTypeChange;

        private Guid _selectedCompanyOrCountry;
        private TreeViewItemViewModel _treeViewModel;

        /// <summary>
        /// Starts both dictionaries empty and the text empty, so readers get empty values instead
        /// of null; the tables, tree model and commands stay null.
        /// </summary>
        public DbConfigureFavoritesViewModel()
        {
            CompaniesOrCountries = new Dictionary<Guid, string>();
            ProductTypes = new Dictionary<Guid, string>();
            CountryOrcompanyText = string.Empty;
        }

        /// <summary>
        /// Setters here and below only store the value and raise no change event, so code that
        /// already read a value won't see a later replacement.
        /// </summary>
        public string CountryOrcompanyText
        {
            get { return _countryOrcompanyText; }
            set { _countryOrcompanyText = value; }
        }

        public Dictionary<Guid, string> ProductTypes
        {
            get { return _productTypes; }
            set { _productTypes = value; }
        }

        public Dictionary<Guid, string> CompaniesOrCountries
        {
            get { return _companiesOrCountries; }
            set { _companiesOrCountries = value; }
        }

        /// <summary>
        /// Returns the same table instance that was set, so row edits made through either reference
        /// are shared.
        /// </summary>
        public DataTable ProductOrTarifsTable
        {
            get { return _productOrTarifsTable; }
            set { _productOrTarifsTable = value; }
        }

        public DataTable FavoritesTable
        {
            get { return _favoritesTable; }
            set { _favoritesTable = value; }
        }

        public ICommand OnAddFavorite
        {
            get { return _onAddFavorite; }
            set { _onAddFavorite = value; }
        }

        public ICommand OnCompanyOrTarifChange
        {
            get { return _onCompanyOrTarifChange; }
            set { _onCompanyOrTarifChange = value; }
        }

        public ICommand OnOk
        {
            get { return _onOk; }
            set { _onOk = value; }
        }

        public ICommand OnRemoveFavorite
        {
            get { return _onRemoveFavorite; }
            set { _onRemoveFavorite = value; }
        }

        public ICommand OnSelectAllFav
        {
            get { return _onSelectAllFav; }
            set { _onSelectAllFav = value; }
        }

        public ICommand OnDeSelectAllFav
        {
            get { return _onDeSelectAllFav; }
            set { _onDeSelectAllFav = value; }
        }

        public ICommand OnSelectAll
        {
            get { return _onSelectAll; }
            set { _onSelectAll = value; }
        }

        public ICommand OnDeSelectAll
        {
            get { return _onDeSelectAll; }
            set { _onDeSelectAll = value; }
        }

        public ICommand OnProductTypeChange
        {
            get { return _onProductTypeChange; }
            set { _onProductTypeChange = value; }
        }

        public Guid SelectedCompanyOrCountry
        {
            get { return _selectedCompanyOrCountry; }
            set { _selectedCompanyOrCountry = value; }
        }

        public TreeViewItemViewModel TreeViewModel
        {
            get { return _treeViewModel; }
            set { _treeViewModel = value; }
        }
    }
}
