/*
 * Declares the operations for finding, loading, copying, saving and deleting IDbItem view models,
 * and for marking items and the listable items that group them as favorites, all addressed by
 * Guid.
 */
using System;
using System.Collections.Generic;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Contracts
{
    public interface IDbItemSelctionService
    {
        IEnumerable<IDbItem> GetAll(Guid listbleItemId, bool onlyFavorites, bool onlyUserDataSets, bool withNotAvailableProducts);

        IEnumerable<IDbItem> GetAll(string searchCriteria);

        List<ProductFieldInfo> GetFieldInfos();

        /// <summary>
        /// The generic signature returns the same concrete type K that was passed in, so callers
        /// need no cast.
        /// </summary>
        K CopyViewModel<K>(K source) where K : IDbItem;

        void DeleteObject(Guid id);

        Dictionary<Guid, string> GetListableItemDict();

        IDbItem GetNewViewModel();

        IDbItem GetViewModelById(Guid id);

        void SaveViewModel(IDbItem viewModel);

        /// <summary>
        /// Item favorites take both the listable item id and the item id.
        /// </summary>
        void AddItemToFavorites(Guid listableItemId, Guid itemId);

        bool IsListableItemInFavorites(Guid selectedListableItemId);

        bool IsItemInFavorites(Guid selectedListableItemId);

        void AddListableItemToFavorites(Guid listableItem);

        void RemoveItemFromFavorites(Guid listableItemId, Guid ItemId);

        void RemoveListableItemFromFavorites(Guid listableItemId);
    }
}
