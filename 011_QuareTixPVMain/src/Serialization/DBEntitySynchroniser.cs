using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.Main.Serialization
{
    /// <summary>
    /// Brings the companies, products and tariffs read from a project file into the user's product
    /// database: a record the database lacks is added; a record the file holds in a newer version
    /// replaces the stored one when UpdateConfirmation sets its flag. Each Add method saves its
    /// changes and returns true if the database changed.
    /// </summary>
    public class DBEntitySynchroniser : IDisposable
    {
        public PvDbContext context { get; set; }

        public AlsavexEventHandlerWithConfirmation UpdateConfirmation { get; set; }

        public bool AddCompaniesToContext(List<Company> companies)
        {
            return Synchronise(companies, c => c.ID, c => c.UpdatedAt, c => c.Name,
                id => context.CompanySet.FirstOrDefault(c => c.ID == id), c => context.CompanySet.AddObject(c), c => context.SetChanges(c));
        }

        public bool AddProductsToContext(List<Product> products)
        {
            return Synchronise(products, p => p.ID, p => p.UpdatedAt, p => p.Name,
                id => context.Products.FirstOrDefault(p => p.ID == id), p => context.Products.AddObject(p), p => context.SetChanges(p));
        }

        public bool AddTariffsToContext(List<Tariff> tariffs)
        {
            return Synchronise(tariffs, t => t.ID, t => t.UpdatedAt, t => t.Name,
                id => context.Tariffs.FirstOrDefault(t => t.ID == id), t => context.Tariffs.AddObject(t), t => context.SetChanges(t));
        }

        private bool Synchronise<T>(IEnumerable<T> items, Func<T, Guid> id, Func<T, DateTime> updatedAt, Func<T, string> name,
            Func<Guid, T> find, Action<T> add, Action<T> update) where T : class
        {
            bool changed = false;
            // A company appears once per product that names it; each ID is handled once.
            var done = new HashSet<Guid>();
            foreach (T item in items.Where(i => i != null))
            {
                if (!done.Add(id(item)))
                    continue;

                T stored = find(id(item));
                if (stored == null)
                {
                    add(item);
                    changed = true;
                }
                else if (updatedAt(item) > updatedAt(stored) && Confirmed(name(item)))
                {
                    update(item);
                    changed = true;
                }
            }
            if (changed)
                context.SaveChanges();
            return changed;
        }

        private bool Confirmed(string name)
        {
            bool confirmed = false;
            if (UpdateConfirmation != null)
                UpdateConfirmation(this, new AlsavexEventArgs(new List<string> { Properties.Resources.RS_Datenbank, name }), ref confirmed);
            return confirmed;
        }

        public void Dispose()
        {
        }
    }
}
