/*
 * Gives generic create, read, update and delete access to one entity set of an Entity Framework
 * object context. The set is created from the context on first use and reused afterwards. Add,
 * Attach, Modify and Remove only change tracked state. Queries return materialized lists, so each
 * read runs against the store at once.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Objects;
using System.Linq;
using System.Linq.Expressions;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Repository of one entity set of the product database (countries, states, tariffs, cell types, ...).
    /// Changes are written by the context's SaveChanges / Commit.
    /// </summary>
    public class GenericRepository<TEntity> : IRepository<TEntity> where TEntity : class, new()
    {
        private readonly IMainModuleContext context;
        /// <summary>
        /// Null until Set is first read; it is kept so that every call on one repository works on
        /// the same object set.
        /// </summary>
        private IObjectSet<TEntity> set;

        public GenericRepository(IMainModuleContext context)
        {
            // Rejecting null here lets Set and the other members use context without checks.
            if (context == null)
            {
                throw new ArgumentNullException("context");
            }
            this.context = context;
        }

        private IObjectSet<TEntity> Set
        {
            get { return set ?? (set = context.CreateObjectSet<TEntity>()); }
        }

        public IContext StoreContext
        {
            // Null when the context does not implement IContext.
            get { return context as IContext; }
        }

        public void Add(TEntity item)
        {
            Set.AddObject(item);
        }

        public void Attach(TEntity item)
        {
            Set.Attach(item);
        }

        public void Modify(TEntity item)
        {
            // When the context is not an ObjectContext, Modify does nothing, so the item is not
            // marked for update.
            var objectContext = context as ObjectContext;
            if (objectContext != null)
            {
                objectContext.ObjectStateManager.ChangeObjectState(item, EntityState.Modified);
            }
        }

        public void Remove(TEntity item)
        {
            Set.DeleteObject(item);
        }

        public IEnumerable<TEntity> GetAll()
        {
            return Set.ToList();
        }

        public IEnumerable<TEntity> GetAll(List<string> includedReferences)
        {
            // Include exists only on ObjectQuery; for other sets the requested references are
            // ignored and a plain list is returned.
            var query = Set as ObjectQuery<TEntity>;
            if (query == null)
            {
                return GetAll();
            }
            // A null list throws here; an empty list gives the same result as GetAll().
            foreach (string include in includedReferences)
            {
                query = query.Include(include);
            }
            return query.ToList();
        }

        public IEnumerable<TEntity> GetBySpec(ISpecification<TEntity> specification)
        {
            return GetFilteredElements(specification.SatisfiedBy());
        }

        public IEnumerable<TEntity> GetFilteredElements(Expression<Func<TEntity, bool>> filter)
        {
            return Set.Where(filter).ToList();
        }

        public IEnumerable<TEntity> GetFilteredElements<TS>(Expression<Func<TEntity, bool>> filter, int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, bool ascending)
        {
            return Page(Set.Where(filter), pageIndex, pageCount, orderByExpression, ascending);
        }

        public IEnumerable<TEntity> GetPagedElements<TS>(int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, bool ascending)
        {
            return Page(Set, pageIndex, pageCount, orderByExpression, ascending);
        }

        public IEnumerable<TEntity> GetPagedElements<TS>(int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, ISpecification<TEntity> specification, bool ascending)
        {
            return Page(Set.Where(specification.SatisfiedBy()), pageIndex, pageCount, orderByExpression, ascending);
        }

        private static IEnumerable<TEntity> Page<TS>(IQueryable<TEntity> query, int pageIndex, int pageCount, Expression<Func<TEntity, TS>> orderByExpression, bool ascending)
        {
            // Ordering comes first because LINQ to Entities accepts Skip only on sorted input.
            var ordered = ascending ? query.OrderBy(orderByExpression) : query.OrderByDescending(orderByExpression);
            // pageIndex counts from zero. For example, pageIndex 2 with pageCount 10 skips 20 rows
            // and returns rows 21 to 30, fewer on the last page and none beyond it.
            return ordered.Skip(pageIndex * pageCount).Take(pageCount).ToList();
        }
    }
}
