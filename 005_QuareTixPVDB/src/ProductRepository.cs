/*
 * Queries products of one subtype from the context's shared Products set and attaches the
 * navigation properties listed in IncludesDictionary to each query. Subclasses add their includes
 * in the constructor, using RefName to turn a property lambda into the dotted path that Include
 * expects. They then delegate to the generic GetAll or GetBySpec.
 */
using System;
using System.Collections.Generic;
using System.Data.Objects;
using System.Linq;
using System.Linq.Expressions;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Base of the product repositories: queries one product type of the Products set, loading the
    /// navigation properties named in IncludesDictionary with it.
    /// </summary>
    public class ProductRepository
    {
        protected readonly IMainModuleContext Context;

        /// <summary>
        /// Mutable and filled by subclass constructors; every later GetAll call applies all
        /// entries, so an addition after construction affects all following queries.
        /// </summary>
        protected List<string> IncludesDictionary;

        public ProductRepository(IMainModuleContext context)
            : this(context, new List<string>())
        {
        }

        public ProductRepository(IMainModuleContext context, List<string> includes)
        {
            if (context == null)
            {
                throw new ArgumentNullException("context");
            }
            this.Context = context;
            // A null list becomes empty, so GetAll can enumerate it without a check.
            this.IncludesDictionary = includes ?? new List<string>();
        }

        /// <summary>The name of the navigation property in p => p.Property.</summary>
        protected string RefName<T>(Expression<Func<T, object>> path)
        {
            var members = new List<System.Reflection.PropertyInfo>();
            MemberPathCollector.CollectMemberPath(path, members);
            return string.Join(".", members.Select(m => m.Name).ToArray());
        }

        public IQueryable<T> GetAll<T>() where T : Product
        {
            var set = this.Context.Products;
            var query = set as ObjectQuery<Product>;
            // When Products is not an ObjectQuery, Include is unavailable and the subtype is
            // returned without its related data.
            if (query == null)
            {
                return set.OfType<T>();
            }
            ObjectQuery<T> typed = query.OfType<T>();
            foreach (string include in this.IncludesDictionary)
            {
                typed = typed.Include(include);
            }
            // Still a deferred query, so callers can add filters before it runs.
            return typed;
        }

        public IEnumerable<T> GetBySpec<T>(ISpecification<T> specification) where T : Product, new()
        {
            if (specification == null)
            {
                throw new ArgumentNullException("specification");
            }
            // ToList executes the query here, unlike GetAll, which stays deferred.
            return this.GetAll<T>().Where(specification.SatisfiedBy()).ToList();
        }
    }

    /// <summary>Repository of the battery inverters (bidirectional inverters) with their efficiency points.</summary>
    public class BatterieInvRepository : ProductRepository
    {
        public BatterieInvRepository(IMainModuleContext context)
            : base(context)
        {
            // Registers the efficiency points as an include so they load with each inverter in the
            // same query.
            IncludesDictionary.Add(RefName<Products_PVInvBidirectional>(t => t.InvBiDirectEfficiencyPoints));
        }

        public IQueryable<Products_PVInvBidirectional> GetAll()
        {
            return GetAll<Products_PVInvBidirectional>();
        }

        public IEnumerable<Products_PVInvBidirectional> FindBatterieInvBySpecification(BatterieInvSpecification specification)
        {
            return GetBySpec(specification);
        }
    }
}
