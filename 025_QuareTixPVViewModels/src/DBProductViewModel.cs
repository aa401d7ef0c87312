using System.Collections.Generic;
using System.Windows;

namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Database Productviewmodel represents the list of tree view items and the selected country ID
    /// </summary>
    public class DBProductViewModel
    {
        private TreeViewSelectDelegate onTreeViewItemSelect;
        /// <summary>
        /// Remains null unless the owner assigns it, so callers must check before invoking.
        /// </summary>
        public TreeViewSelectDelegate OnTreeViewItemSelect
        {
            get { return onTreeViewItemSelect; }
            set { onTreeViewItemSelect = value; }
        }

        /// <summary>
        /// Zero until a country is chosen; it is exposed as SelectedCountryId.
        /// </summary>
        private int selectedCountrySign = 0;

        private List<ITreeViewItemViewModel> treeViewViewModel;

        /// <summary>description of TreeView with Manufacturers' Data</summary>
        public List<ITreeViewItemViewModel> TreeViewViewModel
        {
            get { return treeViewViewModel; }
            set { treeViewViewModel = value; }
        }

        /// <summary>Set/Get the identifier of the selected country</summary>
        public int SelectedCountryId
        {
            get { return selectedCountrySign; }
            set { selectedCountrySign = value; }
        }

        public DBProductViewModel()
        {
            // Starts with an empty list so a bound tree shows no items rather than failing on
            // null.
            this.TreeViewViewModel = new List<ITreeViewItemViewModel>();
        }

    }
}
