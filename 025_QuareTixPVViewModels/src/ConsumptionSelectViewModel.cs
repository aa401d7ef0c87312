/*
 * Holds a list of consumption items, the id of the selected one, and commands for the OK, import,
 * delete and help actions that callers assign from outside.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;

namespace QuareTix.PV.ViewModels
{
    public class ConsumptionSelectViewModel
    {
        public List<ConsumptionViewModelItem> Items;

        public ConsumptionSelectViewModel()
        {
            Items = new List<ConsumptionViewModelItem>();
        }

        public ConsumptionViewModelItem SelecedItem
        {
            get
            {
                // Looks up the item on every read rather than caching it, so it follows later
                // changes to SelectedId or Items. It returns null when no item's Id equals
                // SelectedId.
                var n = Items.FirstOrDefault(x => x.Id.Equals(SelectedId));
                return n;
            }
        }
        public Guid SelectedId { get; set; }
        public ICommand OnOk { get; set; }
        public ICommand OnImport { get; set; }
        public ICommand OnDelete { get; set; }
        public ICommand OnHelp { get; set; }
    }
}
