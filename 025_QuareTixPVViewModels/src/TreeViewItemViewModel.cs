using System.Collections.Generic;

namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Plain tree node of the product selection trees.
    /// </summary>
    public class TreeViewItemViewModel : ITreeViewItemViewModel
    {
        public TreeViewItemViewModel()
        {
            Childs = new List<ITreeViewItemViewModel>();
        }

        public string Caption { get; set; }
        public List<ITreeViewItemViewModel> Childs { get; set; }
        public object Id { get; set; }
        public object Picture { get; set; }
        public object Tag { get; set; }
    }
}
