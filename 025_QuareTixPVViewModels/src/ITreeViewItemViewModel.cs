/*
 * Models a tree node with a caption, an untyped id, picture and tag, and a settable list of child
 * nodes of the same type.
 */
using System.Collections.Generic;
using System.Windows;

namespace QuareTix.PV.ViewModels
{
    public interface ITreeViewItemViewModel
    {
        string Caption { get; set; }
        List<ITreeViewItemViewModel> Childs { get; set; }
        object Id { get; set; }
        object Picture { get; set; }
        object Tag { get; set; }
    }
}
