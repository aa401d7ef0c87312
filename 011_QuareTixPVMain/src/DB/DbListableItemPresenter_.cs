/*
 * Shows database items of type T grouped by listable item, with a favourites branch, and lets the
 * user pick, create, copy, edit or delete them. Initialize builds the view model, creates table
 * columns from the service's field infos, wires the commands, loads the first list and hands the
 * view model to the view. It must run first, because every other method uses viewModel. Each
 * command changes data through the service and then reloads currentFilteredItemList, the tree, the
 * table rows and the enabled flags. OnOk returns the chosen ID in SelectedItemId and writes the
 * column and filter choices back into the configuration.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Windows.Input;
using QuareTix.Common;
using QuareTix.PV.Calculation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;
namespace QuareTix.PV.Main.DB {


/// <summary>
/// The class and IDbItem constraints allow the 'as T' cast in CopyItem and the reading of field
/// values from T's properties.
/// </summary>
public class DbListableItemPresenter_< T > where T : class, IDbItem {
    private IDbItemSelctionService service;
    /// <summary>
    /// Source of the table rows and of the item counts in UpdateFavoritesCommands; it is replaced
    /// before each UpdateFilteredItemTable call.
    /// </summary>
    protected IEnumerable< IDbItem > currentFilteredItemList;
    protected DbListableItemPresenterConfiguration dbListableItemPresenterConfiguration;
    protected IDbEditView< ListableItemViewModel > dbSelectionView;
    /// <summary>
    /// Loaded once in GetFieldInfoAndColumns; the same list defines the table columns and the
    /// values read into each row, so the two stay aligned.
    /// </summary>
    protected List< ProductFieldInfo > fieldInfos;
    protected IConstraintManager iConstraintManager;
    protected IDbViewLoader viewLoader;
    protected ListableItemViewModel viewModel;

    /// <summary>
    /// Only stores its arguments; the view model does not exist until Initialize runs.
    /// </summary>
    public DbListableItemPresenter_ ( IDbEditView< ListableItemViewModel > dbSelectionView, IDbViewLoader viewLoader, IDbItemSelctionService service, DbListableItemPresenterConfiguration dbListableItemPresenterConfiguration, Guid selectedItemId ) {
      SelectedItemId = selectedItemId;
      this.dbSelectionView = dbSelectionView;
      this.service = service;
      this.viewLoader = viewLoader;
      this.dbListableItemPresenterConfiguration = dbListableItemPresenterConfiguration;
    }

    /// <summary>
    /// On entry, the item to preselect; after OnOk, the item the user confirmed.
    /// </summary>
    public Guid SelectedItemId { get; set; }

    /// <summary>
    /// This updates the favourite flags and the tree but not the table, so the row list stays as it
    /// was.
    /// </summary>
    public void AddItemToFavorites ( ) {
      service.AddItemToFavorites ( viewModel.SelectedListableItem, viewModel.SelectedItem );
      UpdateFavoritesCommands ( );
      UpdateTreeMenuFavorites ( );
    }

    public void AddListableItemToFavorites ( ) {
      Guid selectedId = viewModel.SelectedListableItem;
      service.AddListableItemToFavorites ( selectedId );
      UpdateFavoritesCommands ( );
      UpdateTreeMenuFavorites ( );
    }

    /// <summary>
    /// Returns without action if nothing is selected or the item is not a T. The copy gets a new ID
    /// and is marked user-defined and writable, so a copy of a read-only item can be edited and
    /// deleted. It is saved only when the edit dialog returns 1; any other result discards it.
    /// </summary>
    public void CopyItem ( ) {
      T currentViewModel = service.GetViewModelById ( viewModel.SelectedItem ) as T;
      if ( currentViewModel == null ) {
        return;
      }
      T copyViewModel = service.CopyViewModel ( currentViewModel );
      copyViewModel.ID = Guid.NewGuid ( );
      copyViewModel.Name = currentViewModel.Name + Resources.RS_Kopie;
      copyViewModel.IsUserDefined = true;
      copyViewModel.IsReadOnly = false;
      int res = viewLoader.EditDbItem ( copyViewModel );
      if ( res == 1 ) {
        service.SaveViewModel ( copyViewModel );
        // The tree moves to the copy's listable item and the copy is added to favourites before
        // the list is reloaded.
        viewModel.SelectedListableItem = copyViewModel.ListableItemId;
        service.AddItemToFavorites ( copyViewModel.ListableItemId, copyViewModel.ID );
        currentFilteredItemList = GetItemInRightListableItem ( );
        UpdateTreeMenuFavorites ( );
        UpdateFilteredItemTable ( );
      }
    }

    /// <summary>
    /// Adds one column per field info, named by FieldName, which is also the property read from T
    /// and the row index used when filling rows. A field with no FieldType becomes a string column.
    /// A repeated FieldName makes Columns.Add throw.
    /// </summary>
    public void CreateColumns ( ) {
      DataColumn column = null;
      foreach ( ProductFieldInfo fieldInfo in fieldInfos ) {
        Type fieldType;
        if ( fieldInfo.FieldType == null ) {
          fieldType = typeof(string);
        } else {
          fieldType = fieldInfo.FieldType;
        }
        column = viewModel.ItemsTable.Columns.Add ( fieldInfo.FieldName, fieldType );
        column.Caption = fieldInfo.FieldDescriptionWithUnit;
      }
    }

    /// <summary>
    /// Deletes without asking. UpdateSelectableCommands runs last, so its check of the now-empty
    /// selection overrides the count-based Edit, Copy and Delete flags set by
    /// UpdateFavoritesCommands.
    /// </summary>
    public void DeleteItem ( ) {
      service.DeleteObject ( viewModel.SelectedItem );
      viewModel.SelectedItem = Guid.Empty;
      currentFilteredItemList = GetItemInRightListableItem ( );
      UpdateFilteredItemTable ( );
      UpdateFavoritesCommands ( );
      UpdateSelectableCommands ( );
    }

    /// <summary>
    /// Edits the stored item in place. After a save, the item's listable item may have changed, so
    /// the tree selection follows it before the list is reloaded.
    /// </summary>
    public void EditItem ( ) {
      IDbItem currentViewModel = service.GetViewModelById ( viewModel.SelectedItem );
      if ( currentViewModel == null ) {
        return;
      }
      int res = viewLoader.EditDbItem ( currentViewModel );
      if ( res == 1 ) {
        service.SaveViewModel ( currentViewModel );
        viewModel.SelectedListableItem = currentViewModel.ListableItemId;
        currentFilteredItemList = GetItemInRightListableItem ( );
        UpdateTreeMenuFavorites ( );
        UpdateFilteredItemTable ( );
      }
    }

    /// <summary>
    /// The order matters. The view model must exist before GetFieldInfoAndColumns fills its column
    /// dictionaries. The table must exist before CreateColumns. The listable item of the
    /// preselected item is set before the list is loaded, so that item's group is shown. The view
    /// receives the view model only after everything is filled.
    /// </summary>
    public void Initialize ( ) {
      viewModel = new ListableItemViewModel ( );
      GetFieldInfoAndColumns ( );
      viewModel.ItemsTable = new DataTable ( );
      CreateColumns ( );
      viewModel.FormCaption = dbListableItemPresenterConfiguration.FormCaption;
      viewModel.OnlyUserDefinedDataSets = dbListableItemPresenterConfiguration.OnlyUserDefinedDataSets;
      viewModel.WithNotAvailableDatSets = dbListableItemPresenterConfiguration.WithNotAvailableDataSets;
      viewModel.CrcVisible = false;
      viewModel.SelectAllVisible = false;
      viewModel.UnSelectAllVisible = false;
      viewModel.NewItemEnabled = true;
      viewModel.CopyItemEnabled = false;
      viewModel.NewItem = new DelegateCommand ( NewItem );
      viewModel.EditItem = new DelegateCommand ( EditItem );
      viewModel.CopyItem = new DelegateCommand ( CopyItem );
      viewModel.DeleteItem = new DelegateCommand ( DeleteItem );
      viewModel.AddItemToFavorites = new DelegateCommand ( AddItemToFavorites );
      viewModel.RemoveItemFromFavorites = new DelegateCommand ( RemoveItemFromFavorites );
      viewModel.AddListableItemToFavorites = new DelegateCommand ( AddListableItemToFavorites );
      viewModel.RemoveListableItemFromFavorites = new DelegateCommand ( RemoveListableItemFromFavorites );
      viewModel.SelectedItemChanched = new DelegateCommand ( UpdateSelectableCommands );
      viewModel.OnSelectTreeViewItem = new DelegateCommand ( OnSelectTreeViewItem );
      viewModel.OnOnlyUserDefinedChecked = new DelegateCommand ( OnlyUserDefinedChecked );
      viewModel.OnSearchItemsFromText = new DelegateCommand ( OnSearchItemsFromText );
      viewModel.OnWithNotAvailableChecked = new DelegateCommand ( WithNotAvailableChecked );
      viewModel.Ok = new DelegateCommand ( OnOk );
      // If SelectedItemId matches no item, SelectedListableItem keeps its default, and the
      // selection set below has no matching row.
      IDbItem vm = service.GetViewModelById ( SelectedItemId );
      if ( vm != null ) {
        viewModel.SelectedListableItem = vm.ListableItemId;
      }
      currentFilteredItemList = GetItemInRightListableItem ( );
      UpdateTreeMenuFavorites ( );
      UpdateFilteredItemTable ( );
      viewModel.SelectedItem = SelectedItemId;
      UpdateSelectableCommands ( );
      dbSelectionView.ViewModel = viewModel;
      dbSelectionView.Initialize ( );
    }

    /// <summary>
    /// The service supplies the blank item. It is saved only if the dialog returns 1 and is then
    /// added to favourites under its listable item.
    /// </summary>
    public void NewItem ( ) {
      IDbItem currentViewModel = service.GetNewViewModel ( );
      int res = viewLoader.EditDbItem ( currentViewModel );
      if ( res == 1 ) {
        service.SaveViewModel ( currentViewModel );
        viewModel.SelectedListableItem = currentViewModel.ListableItemId;
        service.AddItemToFavorites ( currentViewModel.ListableItemId, currentViewModel.ID );
        currentFilteredItemList = GetItemInRightListableItem ( );
        UpdateTreeMenuFavorites ( );
        UpdateFilteredItemTable ( );
        UpdateSelectableCommands ( );
      }
    }

    /// <summary>
    /// Records the choice and saves the dialog settings; it does not close the view itself.
    /// </summary>
    public void OnOk ( ) {
      SelectedItemId = viewModel.SelectedItem;
      SaveGuiStatus ( );
    }

    /// <summary>
    /// After refiltering, selects the first remaining item, or Guid.Empty if none is left. With an
    /// empty selection, UpdateFavoritesCommands disables Ok.
    /// </summary>
    public void OnlyUserDefinedChecked ( ) {
      currentFilteredItemList = GetItemInRightListableItem ( );
      UpdateFilteredItemTable ( );
      if ( currentFilteredItemList.Count ( ) > 0 ) {
        viewModel.SelectedItem = currentFilteredItemList.First ( ).ID;
      } else {
        viewModel.SelectedItem = Guid.Empty;
      }
      UpdateFavoritesCommands ( );
      UpdateSelectableCommands ( );
    }

    /// <summary>
    /// Reloads the list because, while a favourites node is selected, the removed item should no
    /// longer be listed.
    /// </summary>
    public void RemoveItemFromFavorites ( ) {
      service.RemoveItemFromFavorites ( viewModel.SelectedListableItem, viewModel.SelectedItem );
      currentFilteredItemList = GetItemInRightListableItem ( );
      UpdateFilteredItemTable ( );
      UpdateFavoritesCommands ( );
    }

    /// <summary>
    /// Rebuilds the table from the current list without fetching it again.
    /// </summary>
    public void RemoveListableItemFromFavorites ( ) {
      service.RemoveListableItemFromFavorites ( viewModel.SelectedListableItem );
      UpdateFavoritesCommands ( );
      UpdateTreeMenuFavorites ( );
      UpdateFilteredItemTable ( );
    }

    /// <summary>
    /// Rebuilds VisibleColumns from the view model's visible-column dictionary, so the next
    /// GetFieldInfoAndColumns restores the same columns. The configuration object passed to the
    /// constructor is changed in place.
    /// </summary>
    public void SaveGuiStatus ( ) {
      dbListableItemPresenterConfiguration.VisibleColumns.Clear ( );
      foreach ( KeyValuePair< Guid, string > keyValuePair in viewModel.VisibleColumnsDict ) {
        dbListableItemPresenterConfiguration.VisibleColumns.Add ( keyValuePair.Key );
      }
      dbListableItemPresenterConfiguration.OnlyUserDefinedDataSets = viewModel.OnlyUserDefinedDataSets;
      dbListableItemPresenterConfiguration.WithNotAvailableDataSets = viewModel.WithNotAvailableDatSets;
    }

    /// <summary>
    /// Text search replaces the list using only SearchText, ignoring the tree node and both check
    /// boxes; the selection and command flags are left unchanged.
    /// </summary>
    public void OnSearchItemsFromText ( ) {
      currentFilteredItemList = service.GetAll ( viewModel.SearchText );
      UpdateFilteredItemTable ( );
    }

    public void WithNotAvailableChecked ( ) {
      currentFilteredItemList = GetItemInRightListableItem ( );
      UpdateFilteredItemTable ( );
    }

    /// <summary>
    /// For each field: it is offered if CanUserViewField is set, and shown if it is a default or
    /// saved field. When a saved list exists, shown fields not in it are removed. Example: saved
    /// {B}, fields A (default) and B. A is added then removed and B is kept, so saved choices
    /// replace the defaults. ToArray takes a copy so entries can be removed during the loop. A
    /// duplicate field Id makes Dictionary.Add throw.
    /// </summary>
    private void GetFieldInfoAndColumns ( ) {
      fieldInfos = service.GetFieldInfos ( );
      List< Guid > visibleColumns = dbListableItemPresenterConfiguration.VisibleColumns;
      foreach ( ProductFieldInfo fieldInfo in fieldInfos ) {
        if ( fieldInfo.CanUserViewField ) {
          viewModel.AllVisibleColumnsDict.Add ( fieldInfo.Id, fieldInfo.FieldName );
        }
        if ( fieldInfo.ShowAsDefault || visibleColumns.Contains ( fieldInfo.Id ) ) {
          viewModel.VisibleColumnsDict.Add ( fieldInfo.Id, fieldInfo.FieldName );
        }
        if ( visibleColumns.Count > 0 ) {
          foreach ( KeyValuePair< Guid, string > visibleColumn in viewModel.VisibleColumnsDict.ToArray ( ) ) {
            if ( !visibleColumns.Contains ( visibleColumn.Key ) ) {
              viewModel.VisibleColumnsDict.Remove ( visibleColumn.Key );
            }
          }
        }
      }
    }

    private void UpdateFilteredItemTable ( ) {
      // Clear removes the rows but keeps the columns made in CreateColumns. The rows are the
      // filtered list's items, each field read from T by its FieldName.
      viewModel.ItemsTable.Clear ( );
      foreach ( IDbItem item in currentFilteredItemList ) {
        DataRow row = viewModel.ItemsTable.NewRow ( );
        foreach ( ProductFieldInfo fieldInfo in fieldInfos ) {
          // Each FieldName must name a public property of T, because GetProperty returns null
          // otherwise.
          object value = typeof(T).GetProperty ( fieldInfo.FieldName ).GetValue ( item, null );
          // Float values are shown multiplied by the field factor, as the column caption's unit says.
          if ( fieldInfo.FieldType == typeof(float) ) value = Convert.ToSingle ( value ) * fieldInfo.FieldFaktor;
          // Null property values are stored as DBNull.Value, the DataTable marker for an empty
          // cell.
          row[fieldInfo.FieldName] = value ?? DBNull.Value;
        }
        viewModel.ItemsTable.Rows.Add ( row );
      }
    }

    /// <summary>
    /// Rebuilds the whole tree on each call. The favourites root comes first and the all-items root
    /// is added last, after it is filled. Every listable item appears under all-items, and
    /// favourite ones appear again under favourites.
    /// </summary>
    private void UpdateTreeMenuFavorites ( ) {
      Dictionary< Guid, string > list = service.GetListableItemDict ( );
      TreeViewItemViewModel viewModelRoot = new TreeViewItemViewModel ( );
      viewModel.TreeViewModel = viewModelRoot;
      TreeViewItemViewModel favoritesRootElement = new TreeViewItemViewModel
                                                   {
                                                       Caption = Resources.RS_Favoriten,
                                                       Id = TreeViewConst.AllItemsInFavorites,
                                                       Picture = Images.favoriten,
                                                       Tag = TreeViewConst.AllItemsInFavorites
                                                   };
      viewModelRoot.Childs.Add ( favoritesRootElement );
      TreeViewItemViewModel allRootElement = new TreeViewItemViewModel
                                             {
                                                 Caption = Resources.RS_Countries,
                                                 Id = Guid.Empty,
                                                 Picture = Images.laender,
                                                 Tag = TreeViewConst.AllItems
                                             };
      foreach ( KeyValuePair< Guid, string > listItem in list ) {
        allRootElement.Childs.Add ( new TreeViewItemViewModel ( )
                                    {
                                        Caption = listItem.Value,
                                        Id = listItem.Key,
                                        Picture = Images.laender,
                                        Tag = Guid.NewGuid ( )
                                    } );
        if ( service.IsListableItemInFavorites ( listItem.Key ) ) {
          favoritesRootElement.Childs.Add ( new TreeViewItemViewModel ( )
                                            {
                                                Caption = listItem.Value,
                                                Id = listItem.Key,
                                                Picture = Images.laender,
                                                Tag = TreeViewConst.Favorites
                                            } );
        }
      }
      viewModelRoot.Childs.Add ( allRootElement );
    }

    /// <summary>
    /// The second argument is true only when the selected category is a favourites node. The
    /// current state of both check boxes is always passed along.
    /// </summary>
    private IEnumerable< IDbItem > GetItemInRightListableItem ( ) {
      return service.GetAll ( viewModel.SelectedListableItem,
                              viewModel.CategorySelectedListableItem.Equals ( TreeViewConst.Favorites )
                              || viewModel.CategorySelectedListableItem.Equals ( TreeViewConst.AllItemsInFavorites ), viewModel.OnlyUserDefinedDataSets, viewModel.WithNotAvailableDatSets );
    }

    /// <summary>
    /// First every flag follows whether the selected ID resolves to an item; with none, all six
    /// stay false. Otherwise the favourite add and remove flags are exclusive. Delete also requires
    /// the item to be writable and not in NotDeleteableList. Example: a read-only favourite enables
    /// Remove, Edit, Copy and Ok, and disables Add and Delete.
    /// </summary>
    private void UpdateSelectableCommands ( ) {
      IDbItem selectedItem = service.GetViewModelById ( viewModel.SelectedItem );
      viewModel.EditItemEnabled = selectedItem != null;
      viewModel.CopyItemEnabled = selectedItem != null;
      viewModel.AddItemToFavoritesEnabled = selectedItem != null;
      viewModel.OkEnabled = selectedItem != null;
      viewModel.RemoveItemFromFavoritesEnabled = selectedItem != null;
      viewModel.DeleteItemEnabled = selectedItem != null;
      if ( selectedItem == null ) {
        return;
      }
      viewModel.RemoveItemFromFavoritesEnabled = service.IsItemInFavorites ( selectedItem.ID );
      viewModel.AddItemToFavoritesEnabled = !viewModel.RemoveItemFromFavoritesEnabled;
      viewModel.DeleteItemEnabled = !selectedItem.IsReadOnly && !dbListableItemPresenterConfiguration.NotDeleteableList.Contains ( selectedItem.ID );
      viewModel.CopyItemEnabled = true;
      viewModel.EditItemEnabled = true;
    }

    /// <summary>
    /// Unlike OnlyUserDefinedChecked, an empty result keeps the previous selection instead of
    /// clearing it.
    /// </summary>
    private void OnSelectTreeViewItem ( ) {
      currentFilteredItemList = GetItemInRightListableItem ( );
      UpdateFilteredItemTable ( );
      if ( currentFilteredItemList.Count ( ) > 0 ) {
        viewModel.SelectedItem = currentFilteredItemList.First ( ).ID;
      }
      UpdateFavoritesCommands ( );
      UpdateSelectableCommands ( );
    }

    /// <summary>
    /// The listable-item add and remove flags are exclusive, and both are off for the two pseudo
    /// nodes AllItems and AllItemsInFavorites. The item-level flags depend only on whether the list
    /// has entries. UpdateSelectableCommands usually runs afterwards and refines them.
    /// </summary>
    private void UpdateFavoritesCommands ( ) {
      viewModel.RemoveListableItemFromFavoritesEnabled = service.IsListableItemInFavorites ( viewModel.SelectedListableItem );
      viewModel.AddListableItemToFavoritesEnabled = !viewModel.RemoveListableItemFromFavoritesEnabled;
      if ( viewModel.SelectedListableItem == TreeViewConst.AllItems || viewModel.SelectedListableItem == TreeViewConst.AllItemsInFavorites ) {
        viewModel.AddListableItemToFavoritesEnabled = false;
        viewModel.RemoveListableItemFromFavoritesEnabled = false;
      }
      viewModel.DeleteItemEnabled = currentFilteredItemList.Count ( ) > 0;
      viewModel.CopyItemEnabled = currentFilteredItemList.Count ( ) > 0;
      viewModel.EditItemEnabled = currentFilteredItemList.Count ( ) > 0;
      viewModel.OkEnabled = viewModel.SelectedItem != Guid.Empty;
      viewModel.AddItemToFavoritesEnabled = !service.IsItemInFavorites ( viewModel.SelectedItem );
      viewModel.RemoveItemFromFavoritesEnabled = service.IsItemInFavorites ( viewModel.SelectedItem );
    }

  }

}
