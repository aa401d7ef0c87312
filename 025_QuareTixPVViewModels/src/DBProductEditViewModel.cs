using System.Collections.Generic;
using System.Windows.Input;

namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Class DBProductEditViewModel, controls the editing of product data.
    /// </summary>
    public class DBProductEditViewModel : ObservableObject
    {
        // UI will bind to this command.
        private ICommand okCommand;
        /// <summary>
        /// The command is whatever the owner assigns; it stays null until set, so bindings to it do
        /// nothing before then.
        /// </summary>
        public ICommand OKCommand
        {
            get { return okCommand; }
            set { okCommand = value; }
        }

        private bool bReadOnly;
        /// <summary>
        /// Setting this raises no change notification, so it must be set before the view binds to
        /// it.
        /// </summary>
        public bool ReadOnly
        {
            get { return bReadOnly; }
            set { bReadOnly = value; }
        }


        // UI will call this command to set the currently selected
        // ITreeViewItemViewModel if its TreeView is not serving.
        private ICommand treeViewSelectCommand;
        public ICommand TreeViewSelectCommand
        {
            get { return treeViewSelectCommand; }
            set { treeViewSelectCommand = value; }
        }

        private ITreeViewItemViewModel treeViewViewModel;
        public ITreeViewItemViewModel iTreeViewItemViewModel
        {
            get { return treeViewViewModel; }
            set { treeViewViewModel = value; }
        }

        
        /// <summary>
        /// Created empty by the constructor, but the setter accepts null, which would break lookups
        /// in the binding code.
        /// </summary>
        private Dictionary<string, string> errorDictionary;
        public Dictionary<string, string> ErrorDictionary
        {
            get { return this.errorDictionary; }
            set { this.errorDictionary = value; }
        }

        /// <summary>
        /// View-Caption
        /// </summary>
        public string ViewCaption
        {
            get { return this.viewCaption; }
            set { this.viewCaption = value; }
        }
        private string viewCaption;


        public DBProductEditViewModel()
        {
            // Starts empty so error lookups work before any field has been validated.
            this.errorDictionary = new Dictionary<string,string>();
        }
    }
}
