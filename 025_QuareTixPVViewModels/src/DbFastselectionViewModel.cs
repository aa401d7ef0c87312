/*
 * Holds the state of a two-level dataset selection: the filtered first-level choices keyed by
 * Guid, the second-level entries, the selected ID for each level, and the favorites options. All
 * behaviour comes from the ICommand properties, which callers assign. No property raises change
 * notifications.
 */
using System;
using System.Windows.Input;
using System.Collections.Generic;

namespace QuareTix.PV.ViewModels
{
    public class DbFastselectionViewModel
    {
        /// <summary>
        /// These two are public fields, not properties. The constructor fills them with empty
        /// collections, so they are not null until a caller replaces them.
        /// </summary>
        public Dictionary<Guid, String> FilteredDatasets1;
        public List<DbFastDataset2ViewModel> FilteredDatasets2;

        public ICommand OnAvailableDatasets1Changed { get; set; }
        public ICommand OnAvailableDatsets2Changed { get; set; }
        public ICommand OnShowEditor { get; set; }
        public ICommand OnShowExtendedSelection { get; set; }
        public ICommand OnShowSelectedDatsets1 { get; set; }
        public ICommand OnOnlyFavoritesChanged { get; set; }
        public ICommand OnConfigureFavorites { get; set; }
        public ICommand OnRefreshView { get; set; }

        public Boolean OnlyFavorites { get; set; }
        public String ProductDescription { get; set; }
        public Guid SelectedDataset1Id { get; set; }
        public Guid SelectedDataset2Id { get; set; }
        public Boolean IsFavoritesSelectionVisible { get; set; }

        /// <summary>
        /// Only the two filtered collections are created here. The commands stay null and the
        /// selected IDs stay Guid.Empty until a caller sets them.
        /// </summary>
        public DbFastselectionViewModel ()
        {
            FilteredDatasets1 = new Dictionary<Guid, String>();
            FilteredDatasets2 = new List<DbFastDataset2ViewModel>();
        }
    }
}
