/*
 * Holds simple list-editing state: items with an id, a name and read-only and delete flags, plus
 * the selected item's id, a text value and a close command.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;

namespace QuareTix.PV.ViewModels
{
    public class DbListEditViewModelItem
    {
        public Guid Id { get; set; }
        public bool IsReadOnly { get; set; }
        public bool CanDelete { get; set; }
        public string Name { get; set; }
    }

    public class DbListEditViewModel
    {
        public DbListEditViewModel()
        {
            // Items starts empty; SelectedId defaults to Guid.Empty and OnClose to null until a
            // caller sets them.
            Items = new List<DbListEditViewModelItem>();
        }

        public List<DbListEditViewModelItem> Items { get; set; }
        public ICommand OnClose { get; set; }
        public Guid SelectedId { get; set; }
        public string Text { get; set; }
    }
}
