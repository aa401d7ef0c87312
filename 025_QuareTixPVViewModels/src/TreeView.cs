/*
 * Declares two callback signatures that pass untyped objects, so handlers must cast.
 */
using System;
using System.Windows;
namespace QuareTix.PV.ViewModels
{
    public delegate void TreeViewSelectDelegate(Object id, Object objField);

    public delegate void ActionDelegate(Object sender, Object args);
}
