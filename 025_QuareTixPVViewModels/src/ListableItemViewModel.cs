/*
 * Holds the state of an item-list form as plain settable properties: commands, each mostly paired
 * with a boolean flag of the same name plus "Enabled", filter and search flags, selected Guids, a
 * DataTable of items and a tree view model. The class has no logic of its own, so whoever creates
 * it must assign the commands and data.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.ComponentModel;
using System.Windows.Input;
using System.Windows;
using System.Data.Sql;

namespace QuareTix.PV.ViewModels
{
    public class ListableItemViewModel
    {
        public ICommand AddItemToFavorites { get; set; }

        public bool AddItemToFavoritesEnabled { get; set; }

        public ICommand AddListableItemToFavorites { get; set; }

        public bool AddListableItemToFavoritesEnabled { get; set; }

        /// <summary>
        /// Keyed by Guid with a display string. The constructor sets it to an empty dictionary, so
        /// it is never null unless it is reassigned.
        /// </summary>
        public Dictionary<Guid, string> AllVisibleColumnsDict { get; set; }

        public ICommand CopyItem { get; set; }

        public bool CopyItemEnabled { get; set; }

        public Dictionary<Guid, string> Countries { get; set; }

        public bool CountrySelectVisible { get; set; }

        public bool CrcVisible { get; set; }

        public ICommand DeleteItem { get; set; }

        public bool DeleteItemEnabled { get; set; }

        public ICommand EditItem { get; set; }

        public bool EditItemEnabled { get; set; }

        public string FormCaption { get; set; }

        /// <summary>
        /// Stays null until assigned, like every other reference property except the two column
        /// dictionaries.
        /// </summary>
        public DataTable ItemsTable { get; set; }

        public ICommand NewItem { get; set; }

        public bool NewItemEnabled { get; set; }

        public ICommand Ok { get; set; }

        public bool OkEnabled { get; set; }

        public ICommand OnCrcChecked { get; set; }

        public ICommand OnOnlyUserDefinedChecked { get; set; }

        public ICommand OnSearchItemsFromText { get; set; }

        public ICommand OnSelectTreeViewItem { get; set; }

        public ICommand OnWithNotAvailableChecked { get; set; }

        public bool OnlyCrcDataSets { get; set; }

        public bool OnlyUserDefinedDataSets { get; set; }

        public bool ReadOnly { get; set; }

        public ICommand RemoveItemFromFavorites { get; set; }

        public bool RemoveItemFromFavoritesEnabled { get; set; }

        public ICommand RemoveListableItemFromFavorites { get; set; }

        public bool RemoveListableItemFromFavoritesEnabled { get; set; }

        public string SearchText {get;set;}

        public bool SelectAllVisible { get; set; }

        /// <summary>
        /// Holds Guid.Empty until set, so an empty Guid here means no item has been chosen yet.
        /// </summary>
        public Guid SelectedItem { get; set; }

        public ICommand SelectedItemChanched { get; set; }

        public Guid CategorySelectedListableItem { get; set; }

        public Guid SelectedListableItem { get; set; }

        public TreeViewItemViewModel TreeViewModel { get; set; }

        public bool UnSelectAllVisible { get; set; }

        public Dictionary<Guid, string> VisibleColumnsDict { get; set; }

        public bool WithNotAvailableDatSets { get; set; }

        public bool WithProductSelection { get; set; }

        /// <summary>
        /// Only the two column dictionaries get a value here. Commands, strings, Countries,
        /// ItemsTable and TreeViewModel start as null and must be set before use.
        /// </summary>
        public ListableItemViewModel()
        {
            VisibleColumnsDict = new Dictionary<Guid, string>();

            AllVisibleColumnsDict = new Dictionary<Guid, string>();
        }

    }
}
