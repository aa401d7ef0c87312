/*
 * Drives a selection dialog for database items grouped under listable items. Initialize must run
 * first: it builds the view model, the field infos and the table columns, binds the view's
 * commands to this presenter's methods, and hands the model to the view. Most user actions call
 * the service, then rebuild currentFilteredItemList through GetFilteredItems and redraw the table.
 * They also rebuild the tree when favorites or listable items change, and recompute which buttons
 * are enabled. OnOk stores the chosen item id and writes the visible columns and filter flags back
 * into the configuration object.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using QuareTix.PV.ViewModels;
using QuareTix.PV.Contracts;
using System.Data;
using QuareTix.Common.CAD;
using Infragistics.Win.UltraWinTree;
using QuareTix.PV.Main.Properties;
using System.Windows.Input;

namespace QuareTix.PV.Main.DB
{
    /// <summary>
    /// T is the concrete item type: CopyItem casts to it, and CreateTable reads cell values by
    /// reflection from T's public properties named after the field names.
    /// </summary>
    public class DbListableItemPresenter<T> where T : class, IDbItem
    {
        /// <summary>
        /// Holds the rows currently shown; CreateTable and SetRemoveListableItemFromFavoritesState
        /// both read it, so it must be assigned before either runs.
        /// </summary>
        protected IEnumerable<IDbItem> currentFilteredItemList;
        protected DbListableItemPresenterConfiguration dbListableItemPresenterConfiguration;
        protected IDbEditView<ListableItemViewModel> dbSelectionView;
        /// <summary>
        /// Filled once in Initialize; it defines both the table columns and the property names
        /// CreateTable reads, which keeps the two aligned.
        /// </summary>
        protected List<ProductFieldInfo> fieldInfos;
        protected IConstraintManager iConstraintManager;
        protected IDbViewLoader viewLoader;
        protected ListableItemViewModel viewModel;
        private IDbItemSelctionService model;
        private Guid selectedItemId;

        public DbListableItemPresenter(IDbEditView<ListableItemViewModel> dbSelectionView, IDbViewLoader viewLoader, IDbItemSelctionService service, DbListableItemPresenterConfiguration dbListableItemPresenterConfiguration, Guid selectedItemId)
        {
            SelectedItemId = selectedItemId;
            this.dbSelectionView = dbSelectionView;
            model = service;
            this.viewLoader = viewLoader;
            this.dbListableItemPresenterConfiguration = dbListableItemPresenterConfiguration;
        }

        /// <summary>
        /// Holds the preselected id on entry and, after OnOk, the id the user confirmed.
        /// </summary>
        public Guid SelectedItemId
        {
            get { return selectedItemId; }
            set { selectedItemId = value; }
        }

        public void AddItemToFavorites()
        {
            model.AddItemToFavorites(viewModel.SelectedListableItem, viewModel.SelectedItem);
            // The tree is rebuilt afterwards so its favorites branch reflects the service's new
            // state.
            SetRemoveListableItemFromFavoritesState();
            CreateTreeModel();
        }

        public void AddListableItemToFavorites()
        {
            Guid selectedListableItemId = viewModel.SelectedListableItem;
            model.AddListableItemToFavorites(selectedListableItemId);
            SetRemoveListableItemFromFavoritesState();
            CreateTreeModel();
        }

        public void CopyItem()
        {
            // Returns without action when nothing is selected or the stored item is not a T.
            var oldDataSet = model.GetViewModelById(viewModel.SelectedItem) as T;

            if (oldDataSet == null)
            {
                return;
            }

            var newItem = model.CopyViewModel<T>(oldDataSet);
            // The copy gets a new id and is marked user defined and writable, so it can be edited;
            // e.g. "Foo" becomes "Foo - " plus the localized copy word plus "(*)".
            newItem.ID = Guid.NewGuid();
            newItem.Name = newItem.Name + " - " + Resources.RS_Kopie + "(*)";
            newItem.IsUserDefined = true;
            newItem.IsReadOnly = false;

            // Nothing is saved unless the editor returns Ok, so cancelling discards the copy.
            var viewResult = viewLoader.EditDbItem(newItem);

            if (viewResult == (int)ReturnStates.Ok)
            {
                model.SaveViewModel(newItem);
                // Selection moves to the copy and it is added to favorites before refiltering, so
                // the refreshed tree and table can include it.
                viewModel.SelectedListableItem = newItem.ListableItemId;
                viewModel.SelectedItem = newItem.ID;
                model.AddItemToFavorites(newItem.ListableItemId, newItem.ID);
                currentFilteredItemList = GetFilteredItems();
                CreateTreeModel();
                CreateTable();
            }
        }

        public void CreateColumns()
        {
            DataColumn column = null;

            foreach (var fieldInfo in fieldInfos)
            {
                Type fieldType;
                // Fields without a declared type become string columns.
                if (fieldInfo.FieldType == null)
                {
                    fieldType = typeof(String);
                }
                else
                {
                    fieldType = fieldInfo.FieldType;
                }

                // The column name must equal the field name because CreateTable indexes rows by
                // it; a duplicate name makes Columns.Add throw.
                column = viewModel.ItemsTable.Columns.Add(fieldInfo.FieldName, fieldType);
                column.Caption = fieldInfo.FieldDescriptionWithUnit;
            }
        }

        public void DeleteItem()
        {
            model.DeleteObject(viewModel.SelectedItem);
            // The deleted id no longer resolves, so the selection is cleared.
            viewModel.SelectedItem = Guid.Empty;
            currentFilteredItemList = GetFilteredItems();
            CreateTable();
            SetRemoveListableItemFromFavoritesState();
            // This runs last, so its no-selection result overrides the count-based states set just
            // before.
            SetActionButtonState();
        }

        public void EditItem()
        {
            bool result;
            IDbItem viewModelById = model.GetViewModelById(viewModel.SelectedItem);

            if (viewModelById == null)
            {
                return;
            }

            // The stored object is edited in place; it is saved only on Ok, and the listable item
            // selection then follows the item.
            result = viewLoader.EditDbItem(viewModelById) == (int)ReturnStates.Ok;

            if (result)
            {
                model.SaveViewModel(viewModelById);
                viewModel.SelectedListableItem = viewModelById.ListableItemId;
                currentFilteredItemList = GetFilteredItems();
                CreateTreeModel();
                CreateTable();
            }
        }

        public void Initialize()
        {
            // Order matters: field infos must exist before CreateColumns, and the table must exist
            // before columns are added to it.
            viewModel = new ListableItemViewModel();
            CreateProductFields();
            viewModel.ItemsTable = new DataTable();
            CreateColumns();
            viewModel.FormCaption = dbListableItemPresenterConfiguration.FormCaption;
            viewModel.OnlyUserDefinedDataSets = dbListableItemPresenterConfiguration.OnlyUserDefinedDataSets;
            viewModel.WithNotAvailableDatSets = dbListableItemPresenterConfiguration.WithNotAvailableDataSets;
            viewModel.CrcVisible = false;
            viewModel.SelectAllVisible = false;
            viewModel.UnSelectAllVisible = false;
            viewModel.NewItemEnabled = true;
            viewModel.CopyItemEnabled = false;

            viewModel.NewItem = new DelegateCommand(NewItem);
            viewModel.EditItem = new DelegateCommand(EditItem);
            viewModel.CopyItem = new DelegateCommand(CopyItem);
            viewModel.DeleteItem = new DelegateCommand(DeleteItem);
            viewModel.AddItemToFavorites = new DelegateCommand(AddItemToFavorites);
            viewModel.RemoveItemFromFavorites = new DelegateCommand(RemoveItemFromFavorites);
            viewModel.AddListableItemToFavorites = new DelegateCommand(AddListableItemToFavorites);
            viewModel.RemoveListableItemFromFavorites = new DelegateCommand(RemoveListableItemFromFavorites);
            viewModel.SelectedItemChanched = new DelegateCommand(SetActionButtonState);
            viewModel.OnSelectTreeViewItem = new DelegateCommand(SelectTreeViewItem);
            viewModel.OnOnlyUserDefinedChecked = new DelegateCommand(OnlyUserDefinedChecked);
            viewModel.OnSearchItemsFromText = new DelegateCommand(OnSearchItemsFromText);
            viewModel.OnWithNotAvailableChecked = new DelegateCommand(WithNotAvailableChecked);
            viewModel.Ok = new DelegateCommand(OnOk);
            // If the preselected id resolves, its listable item is selected first so that the
            // filtered list contains it.
            IDbItem viewModelById =
             model.GetViewModelById(SelectedItemId);

            if (viewModelById != null)
            {
                viewModel.SelectedListableItem = viewModelById.ListableItemId;
            }

            currentFilteredItemList = GetFilteredItems();
            CreateTreeModel();
            CreateTable();
            // The item is selected only after the table is filled, and button states are then
            // computed from that selection.
            viewModel.SelectedItem = SelectedItemId;
            SetActionButtonState();
            // The view receives the model only after it is fully populated.
            dbSelectionView.ViewModel = viewModel;
            dbSelectionView.Initialize();
        }

        public void NewItem()
        {
            IDbItem newViewModel = model.GetNewViewModel();
            // The new item is saved and added to favorites only if the editor returns Ok.
            int viewResult = viewLoader.EditDbItem(newViewModel);

            if (viewResult == (int)ReturnStates.Ok)
            {
                model.SaveViewModel(newViewModel);
                viewModel.SelectedListableItem = newViewModel.ListableItemId;
                viewModel.SelectedItem = newViewModel.ID;
                model.AddItemToFavorites(newViewModel.ListableItemId, newViewModel.ID);
                currentFilteredItemList = GetFilteredItems();
                CreateTreeModel();
                CreateTable();
                SetActionButtonState();
            }
        }

        private void CreateProductFields()
        {       
            fieldInfos = model.GetFieldInfos();
            var listableCols = dbListableItemPresenterConfiguration.VisibleColumns;

            foreach (var info in fieldInfos)
            {
                // Fields the user may view are offered as column choices.
                if (info.CanUserViewField)
                {
                    viewModel.AllVisibleColumnsDict.Add(info.Id, info.FieldName);
                }

                // A field is shown if it is a default or appears in the saved column list.
                if (info.ShowAsDefault || listableCols.Contains(info.Id))
                {
                    viewModel.VisibleColumnsDict.Add(info.Id, info.FieldName);
                }

                // With a saved list, any visible entry not in it is dropped again; e.g. saved {A}
                // and default field B: B is added, then removed, leaving only A. With an empty
                // saved list, defaults stay.
                if (listableCols.Count > 0)
                {
                    //remove old visible columns from dict which are not valid anymore because sepcial options that was used to save these fields are not more valid
                    foreach (var dictEntry in viewModel.VisibleColumnsDict.ToArray())
                    {
                        if (!listableCols.Contains(dictEntry.Key))
                        {
                            viewModel.VisibleColumnsDict.Remove(dictEntry.Key);
                        }
                    }
                }
            }
        }

        public void OnOk()
        {
            // Captures the confirmed selection before the settings are persisted.
            SelectedItemId = viewModel.SelectedItem;
            SaveGuiStatus();
        }

        public void SaveGuiStatus()
        {
            //save the visible columns
            dbListableItemPresenterConfiguration.VisibleColumns.Clear();

            // The saved list is rebuilt from scratch, so the next Initialize restores exactly
            // these columns.
            foreach (var column in viewModel.VisibleColumnsDict)
            {
                dbListableItemPresenterConfiguration.VisibleColumns.Add(column.Key);
            }

            //save the searchoptions

            dbListableItemPresenterConfiguration.OnlyUserDefinedDataSets = viewModel.OnlyUserDefinedDataSets;
            dbListableItemPresenterConfiguration.WithNotAvailableDataSets = viewModel.WithNotAvailableDatSets;
        }

        public void OnSearchItemsFromText()
        {
            // The text search replaces the list using only the search text, without the tree or
            // checkbox filters, and the tree is left as it is.
            this.currentFilteredItemList = model.GetAll(viewModel.SearchText);
            CreateTable();
        }

        public void OnlyUserDefinedChecked()
        {
            currentFilteredItemList = GetFilteredItems();
            CreateTable();
            
            // Selects the first remaining item or clears the selection, so the selection does not
            // point at an item the new filter hid.
            if (currentFilteredItemList.Count() > 0)
            {
                viewModel.SelectedItem = currentFilteredItemList.First().ID;
            }
            else
            {
                viewModel.SelectedItem = Guid.Empty;
            }

            SetRemoveListableItemFromFavoritesState();
            SetActionButtonState();
        }

        public void RemoveItemFromFavorites()
        {
            model.RemoveItemFromFavorites(viewModel.SelectedListableItem, viewModel.SelectedItem);
            // Refilters because, in a favorites view, the removed item may no longer belong in the
            // list.
            currentFilteredItemList = GetFilteredItems();
            CreateTable();
            SetRemoveListableItemFromFavoritesState();
        }

        public void RemoveListableItemFromFavorites()
        {
            model.RemoveListableItemFromFavorites(viewModel.SelectedListableItem);
            SetRemoveListableItemFromFavoritesState();
            // The tree drops the listable item from favorites; the table is redrawn from the
            // existing list without refiltering.
            CreateTreeModel();
            CreateTable();
        }

        public void WithNotAvailableChecked()
        {
            currentFilteredItemList = GetFilteredItems();
            CreateTable();
        }

        private void CreateTable()
        {
            // Clear removes the rows but keeps the columns built in Initialize.
            viewModel.ItemsTable.Clear();
            DataRow tableRow; 

            foreach (IDbItem item in currentFilteredItemList)
            {
                tableRow = viewModel.ItemsTable.NewRow();

                foreach (ProductFieldInfo fieldInfo in fieldInfos)
                {
                    // Every field name must be a public property of T, or GetProperty returns null
                    // and the call throws.
                    object tableValue = typeof(T).GetProperty(fieldInfo.FieldName).GetValue(item, null);

                    if (fieldInfo.FieldType == typeof(float))
                    {
                        var v = Convert.ToSingle(tableValue);
                        // Float values are scaled by the field factor for display; e.g. 2.5 with
                        // factor 1000 shows 2500, and a null float becomes 0.
                        v *= fieldInfo.FieldFaktor; //umrechnen
                        tableValue = v;
                    }

                    if (fieldInfo.FieldType == typeof(DateTime))
                    {
                        // Convert.ToDateTime turns null into DateTime.MinValue, so only fields of
                        // other types reach the DBNull branch.
                        DateTime v = Convert.ToDateTime(tableValue);
                        tableValue = v;
                    }

                    if (tableValue == null)
                    {
                        tableRow[fieldInfo.FieldName] = DBNull.Value;
                    }
                    else
                    {
                        tableRow[fieldInfo.FieldName] = tableValue;
                    }
                }

                viewModel.ItemsTable.Rows.Add(tableRow);
            }
        }

        private void CreateTreeModel()
        {
            Dictionary<Guid, string> definedListableItems = model.GetListableItemDict();

            // The tree is rebuilt from scratch on each call; the root gets the favorites node
            // first, then the all-items node.
            viewModel.TreeViewModel = new TreeViewItemViewModel();

            // The favorites root uses AllItemsInFavorites as both Id and Tag.
            TreeViewItemViewModel favorites = new TreeViewItemViewModel()
            {
                Caption = Resources.RS_Favoriten,
                Id = TreeViewConst.AllItemsInFavorites,
                Picture = Images.favoriten,
                Tag = TreeViewConst.AllItemsInFavorites
            };

            viewModel.TreeViewModel.Childs.Add(favorites);

            // The all-items node has an empty Id and AllItems as its Tag.
            TreeViewItemViewModel allItemsViewModel =
                new TreeViewItemViewModel()
                {
                    Caption = Resources.RS_Countries,
                    Id = Guid.Empty,
                    Picture = Images.laender,
                    Tag = TreeViewConst.AllItems
                };

            foreach (var listableItem in definedListableItems)
            {
                // Each listable item gets a fresh Guid as Tag, so it equals no TreeViewConst
                // value.
                allItemsViewModel.Childs.Add(
                    new TreeViewItemViewModel()
                {
                    Caption = listableItem.Value,
                    Id = listableItem.Key,
                    Picture = Images.laender,
                    Tag = Guid.NewGuid()
                });

                // Favorite listable items appear a second time under favorites, tagged Favorites.
                if (model.IsListableItemInFavorites(listableItem.Key))
                {
                    favorites.Childs.Add(
                        new TreeViewItemViewModel()
                        {
                            Caption = listableItem.Value,
                            Id = listableItem.Key,
                            Picture = Images.laender,
                            Tag = TreeViewConst.Favorites,
                        });
                }
            }

            viewModel.TreeViewModel.Childs.Add(allItemsViewModel);
        }

        private IEnumerable<IDbItem> GetFilteredItems()
        {
            // Favorites-only filtering applies when the category equals either favorites constant,
            // the Tags given to the favorites root and its children; a node under the all branch
            // yields false.
            bool inFavorites = viewModel.CategorySelectedListableItem.Equals(TreeViewConst.Favorites) || viewModel.CategorySelectedListableItem.Equals(TreeViewConst.AllItemsInFavorites);
            return model.GetAll(viewModel.SelectedListableItem, inFavorites, viewModel.OnlyUserDefinedDataSets, viewModel.WithNotAvailableDatSets);
        }

        private void SetActionButtonState()
        {
            IDbItem selectedItem = model.GetViewModelById(viewModel.SelectedItem);

            // Without a resolvable selection, every item action is disabled and the method
            // returns.
            viewModel.EditItemEnabled = selectedItem != null;
            viewModel.CopyItemEnabled = selectedItem != null;
            viewModel.AddItemToFavoritesEnabled = selectedItem != null;
            viewModel.OkEnabled = selectedItem != null;
            viewModel.RemoveItemFromFavoritesEnabled = selectedItem != null;
            viewModel.DeleteItemEnabled = selectedItem != null;

            if (selectedItem == null)
            {
                return;
            }

            // With a selection, the favorites buttons follow the service, and delete also requires
            // a writable item that is not in NotDeleteableList.
            viewModel.RemoveItemFromFavoritesEnabled = model.IsItemInFavorites(selectedItem.ID);
            viewModel.AddItemToFavoritesEnabled = !viewModel.RemoveItemFromFavoritesEnabled;
            viewModel.DeleteItemEnabled = !selectedItem.IsReadOnly && !dbListableItemPresenterConfiguration.NotDeleteableList.Contains(selectedItem.ID);
            viewModel.CopyItemEnabled = true;
            viewModel.EditItemEnabled = true;
        }

        private void SelectTreeViewItem()
        {
            currentFilteredItemList = GetFilteredItems();
            CreateTable();

            // Unlike OnlyUserDefinedChecked, an empty result leaves the previous selection in
            // place.
            if (currentFilteredItemList.Count() > 0)
            {
                viewModel.SelectedItem = currentFilteredItemList.First().ID;
            }
            
            SetRemoveListableItemFromFavoritesState();
        }

        private void SetRemoveListableItemFromFavoritesState()
        {
            viewModel.RemoveListableItemFromFavoritesEnabled = model.IsListableItemInFavorites(viewModel.SelectedListableItem);
            viewModel.AddListableItemToFavoritesEnabled = !viewModel.RemoveListableItemFromFavoritesEnabled;

            // The aggregate ids are not real listable items, so both listable favorites buttons
            // are disabled for them.
            if (viewModel.SelectedListableItem == TreeViewConst.AllItems || viewModel.SelectedListableItem == TreeViewConst.AllItemsInFavorites)
            {
                viewModel.AddListableItemToFavoritesEnabled = false;
                viewModel.RemoveListableItemFromFavoritesEnabled = false;
            }

            // These states depend only on whether the list has rows; DeleteItem and
            // OnlyUserDefinedChecked then call SetActionButtonState, which overrides them per
            // item.
            viewModel.DeleteItemEnabled = currentFilteredItemList.Count() > 0;
            viewModel.CopyItemEnabled = currentFilteredItemList.Count() > 0;
            viewModel.EditItemEnabled = currentFilteredItemList.Count() > 0;
            viewModel.OkEnabled = viewModel.SelectedItem != Guid.Empty;
            viewModel.AddItemToFavoritesEnabled = !model.IsItemInFavorites(viewModel.SelectedItem);
            viewModel.RemoveItemFromFavoritesEnabled = model.IsItemInFavorites(viewModel.SelectedItem);
        }
    }
}
