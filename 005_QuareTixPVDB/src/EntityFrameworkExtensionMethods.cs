using System;
using System.Linq;
using System.Data.Objects.DataClasses;
using System.Data.Objects;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Data;
using System.Data.Metadata.Edm;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Useful extension methods for Entity Framework. Many of these methods work around, or provide
    /// more convenient access to some standard patterns when using Entity Framework.
    /// </summary>
    public static class EntityFrameworkExtensionMethods
    {
        #region GetEntityTypeName, GetEntitySetName, GetEntitySet - reflection & lookup methods

        /// <summary>
        /// Gets the entity set name.
        /// </summary>
        /// <param name="objectQuery">The object query.</param>
        /// <param name="context">The context.</param>
        /// <returns>The default container member.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntitySetName(this ObjectQuery objectQuery, ObjectContext context)
        {
            // Get the entity type from the ObjectQuery. We need this to find the matching
            // collection (entity set) in the container.
            string entityTypeName = GetEntityTypeName(objectQuery);

            // Matching is by type name only, so two types with the same short name in different
            // namespaces map to the first set found.
            return GetEntitySetName(entityTypeName, context);
        }

        /// <summary>
        /// Gets the name of the entity type for an ObjectQuery.
        /// </summary>
        /// <param name="objectQuery">The object query.</param>
        /// <returns>The name of the entity type for an ObjectQuery.</returns>
        /// <remarks>
        /// This is a convenience method for getting at the entity type name for the ObjectQuery.
        /// Using this method, one can infer the entity set name for the ObjectQuery.
        /// </remarks>
        /// <seealso cref="GetEntitySetName(ObjectQuery, ObjectContext)">GetEntitySetName(ObjectQuery<T>, ObjectContext)</seealso>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntityTypeName(this ObjectQuery objectQuery)
        {
            // This is the conceptual model type name, not the CLR type name, so it matches the
            // element type names in the container.
            return objectQuery.GetResultType().EdmType.Name;
        }

        /// <summary>
        /// Gets the name of the entity set by entity type name and Entity Framework context. 
        /// </summary>
        /// <param name="entityTypeName">Name of the entity type.</param>
        /// <param name="context">The context.</param>
        /// <returns>The default container member.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntitySetName(string entityTypeName, ObjectContext context)
        {
            if (context != null)
            {
                // Only the default container is searched; sets declared in other containers are
                // never found.
                var container = context.MetadataWorkspace.GetEntityContainer(
                    context.DefaultContainerName,
                    DataSpace.CSpace);
                // Returns the first set whose element type has this name; a derived type whose set
                // is declared for its base type yields an empty string.
                return container.BaseEntitySets.Where(meta => meta.ElementType.Name == entityTypeName).Select(c => c.Name).FirstOrDefault() ?? "";
            }

            // Callers get an empty string, never null, when no context is given or no set matches.
            return "";
        }

        /// <summary>
        /// Gets the entity set name for an EntityObject.
        /// </summary>
        /// <param name="entityObject">The entity object.</param>
        /// <param name="context">The context.</param>
        /// <returns>The default container member.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntitySetName(this EntityObject entityObject, ObjectContext context)
        {
            // An attached entity knows its own set, so the metadata lookup is needed only for
            // entities without a key.
            if (entityObject.EntityKey != null)
                return entityObject.EntityKey.EntitySetName;
            else
            {
                // The CLR class name is used as the model type name, which matches only when the
                // two names agree.
                string entityTypeName = GetEntityTypeName(entityObject);

                return GetEntitySetName(entityTypeName, context);
            }
        }

        /// <summary>
        /// Gets the name of the entity type for an EntityObject.
        /// </summary>
        /// <param name="entityObject">The entity object.</param>
        /// <returns>The name of the entity type for an EntityObject.</returns>
        /// <remarks>
        /// This is a convenience method for getting at the entity type name for the EntityObject.
        /// Using this method, one can infer the entity set name for the EntityObject.
        /// </remarks>
        /// <seealso cref="GetEntitySetName(EntityObject, ObjectContext)"/>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntityTypeName(this EntityObject entityObject)
        {
            // GetType returns the runtime type, so a proxy or subclass reports its own name rather
            // than the model type's.
            return entityObject.GetType().Name;
        }

        /// <summary>
        /// Gets the entity set for an EntityObject.
        /// </summary>
        /// <typeparam name="T">Type deriving from EntityObject.</typeparam>
        /// <param name="entityObject">The entity object.</param>
        /// <param name="context">The context.</param>
        /// <returns>The default container member.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static ObjectQuery<T> GetEntitySet<T>(this T entityObject, ObjectContext context) where T : EntityObject
        {
            // A null context, an unnamed set or an unnamed container all produce null rather than
            // an exception.
            if (context != null)
            {
                string entitySetName = GetEntitySetName(entityObject, context);
                string containerName = context.DefaultContainerName;

                // If the entity set or the Entity Model's container is unnamed, just return
                // null (i.e., not found default entity set).
                if (String.IsNullOrEmpty(entitySetName) || String.IsNullOrEmpty(containerName))
                    return null;

                // Brackets quote both names for Entity SQL, for example "[Model].[Accounts]".
                string entityPath = String.Format("[{0}].[{1}]", containerName, entitySetName);
                // The query covers the whole set, not only the given entity.
                return context.CreateQuery<T>(entityPath);
            }

            return null;
        }

        /// <summary>
        /// Gets the name of the entity set for an EntityCollection.
        /// </summary>
        /// <typeparam name="TEntity">The type of the entity held within the collection.</typeparam>
        /// <param name="entityCollection">The entity collection.</param>
        /// <param name="context">The context.</param>
        /// <returns>The name of the entity set for an EntityCollection.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntitySetName<TEntity>(this EntityCollection<TEntity> entityCollection, ObjectContext context)
            where TEntity : class, IEntityWithRelationships
        {
            // The name comes from the generic argument, so it does not depend on what the
            // collection holds, and an empty collection gives the same name.
            string entityTypeName = GetEntityTypeName<TEntity>(entityCollection);

            return GetEntitySetName(entityTypeName, context);
        }

        /// <summary>
        /// Gets the name of the entity type for an EntityCollection.
        /// </summary>
        /// <typeparam name="TEntity">The type of the entity held within the collection.</typeparam>
        /// <param name="entityCollection">The entity collection.</param>
        /// <returns>The name of the entity type for an EntityCollection.</returns>
        /// <remarks>
        /// This is a convenience method for getting at the entity type name for the EntityCollection.
        /// Using this method, one can infer the entity set name for the EntityCollection.
        /// </remarks>
        /// <seealso cref="GetEntitySetName{TEntity}(EntityCollection{TEntity}, ObjectContext)" />
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetEntityTypeName<TEntity>(this EntityCollection<TEntity> entityCollection)
            where TEntity : class, IEntityWithRelationships
        {

            // The collection is never read, so a null collection still returns the type name.
            return typeof(TEntity).Name;
        }

        #endregion
    }
}
