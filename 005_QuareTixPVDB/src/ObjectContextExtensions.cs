using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;
using System.Data.Objects;
using QuareTix.PV.Contracts;
using System.Data;
using System.Data.Objects.DataClasses;
using System.Linq;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Extension methods for entity framework extensions.
    /// </summary>
    public static class EntityObjectExtensions
    {
        /// <summary>
        /// This methods returns the original property value of entityObject if it is Modified else the current property value will be returned
        /// </summary>
        /// <param name="entityObject">EntityObject</param>
        /// <returns>propertyvalue of entityObject</returns>
        internal static T GetOriginalOrCurrentValue<T>(this EntityObject entityObject, string propertyName)
        {
            // no work if nullparam
            if (entityObject == null) return default(T);

            // Only Modified entities have original values that can differ from their current ones.
            // Entities in any other state fall through to the current value.
            if (entityObject.EntityState == EntityState.Modified)
            {
                ObjectContext ctx = GetContext(entityObject);
                ObjectStateEntry entry=null;
                if (ctx != null)
                    ctx.ObjectStateManager.TryGetObjectStateEntry(entityObject, out entry);

                // nullcheck for entitystateentry
                if (entry != null)
                    return (T)entry.OriginalValues.GetValue(entry.OriginalValues.GetOrdinal(propertyName));
            }
            // propertyName must name a public property on the runtime type, and its value must be
            // castable to T. Otherwise reflection or the cast throws.
            return (T)entityObject.GetType().GetProperty(propertyName).GetValue(entityObject, null);
        }

        private static ObjectContext GetContext(EntityObject entityObject)
        {
            foreach (IRelatedEnd relatedEnd in ((IEntityWithRelationships)entityObject).RelationshipManager.GetAllRelatedEnds())
            {
                ObjectQuery query = relatedEnd.CreateSourceQuery() as ObjectQuery;
                if (query != null) return query.Context;
            }
            return null;
        }

    }
}

namespace LazyLoading
{
    internal static class CollectionLoadingExtensions
    {
        /// <summary>
        /// Gets a valid IQueryable for a single Entity that depends on an ObjectCollection of that Entity
        /// loads ObjectCollection if neccessary [Lifecycle.Transient]
        /// </summary>
        public static IQueryable<T> AsLoadedQueryable<T>(this EntityCollection<T> entityCollection,bool isLoadNecessary,EntityObject parentEntity)
            where T : class, IEntityWithRelationships
        {
            // When isLoadNecessary is false, the queryable holds only the items already in memory.
            if (isLoadNecessary)
                entityCollection.LoadIfNeeded(parentEntity);

            return entityCollection.AsQueryable();
        }

        /// <summary>
        /// loads ObjectCollection if neccessary [Lifecycle.Transient]
        /// </summary>
        public static void LoadIfNeeded<T>(this EntityCollection<T> entityCollection, EntityObject parentEntity)
         where T : class, IEntityWithRelationships
        {
            // Already loaded collections are not loaded again, so repeated calls are cheap. A null
            // parent or collection makes the call do nothing.
            if (parentEntity != null && entityCollection != null && !entityCollection.IsLoaded)
            {
                // Only parents that are attached and already exist in the store (Modified or
                // Unchanged) can be loaded from it. Added and Detached parents are skipped.
                if (parentEntity.EntityState == EntityState.Modified ||
                    parentEntity.EntityState == EntityState.Unchanged)
                {
                    entityCollection.Load();
                }
            }
        }
    }
}
