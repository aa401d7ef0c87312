using System;
using System.Data;
using System.Data.Objects;
using System.Data.Objects.DataClasses;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Small extension methods for EntityReference.
    /// </summary>
    internal static class EntityReferenceExtensions
    {
        /// <summary>
        /// This method is used to hook up an IEntityWithRelationships in an EntityReference. EntityReferences
        /// are already hooked up explicitly for existing objects, and when the EntityReference has a value, an exception
        /// will be thrown saying that the object is already in the object services cache. Added objects are different
        /// and require a value to be hooked in when an entitiy key is set.
        /// </summary>
        /// <typeparam name="T">The entity type that the EntityReference points to.</typeparam>
        /// <param name="entityReference">The EntityReference that src is pointing to.</param>
        /// <param name="src">The entity object to hook up.</param>
        [SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", Justification = "Some private locals used for debugging."), MethodImpl(MethodImplOptions.NoInlining)]
        public static void LoadReferenceIfAttached<T>(this EntityReference<T> entityReference, EntityObject src) where T : class, IEntityWithRelationships
        {
            // Nothing happens unless both objects exist, the reference is not yet loaded and it
            // already carries a key; a reference with no key has nothing to fetch or load.
            if (src != null && entityReference != null && !entityReference.IsLoaded && entityReference.EntityKey != null)
            {
                // Added, Modified and Unchanged sources are handled; Detached and Deleted sources
                // fall through and leave the reference as it is.
                if (src.EntityState == EntityState.Added)
                {
                    // An added source whose reference already holds a value is left alone, so
                    // assigning the value here happens at most once per reference.
                    if (entityReference.Value == null)
                    {
                        // Added object w/set entity key. Fetch it and set the value, even
                        // if it is not loaded.
                        //
                        // An existing object will throw an exception since it will try to
                        // hook up an already existing object. Existing objects should come
                        // pre-hooked-up!
                        entityReference.Value = GetEntityByKey<T>(entityReference.EntityKey);
                    }
                }
                else if (src.EntityState == EntityState.Modified || src.EntityState == EntityState.Unchanged)
                {
                    // Associated records loaded.
                    entityReference.Load();
                }
            }
        }

        /// <summary>
        /// Gets the associated id value for the relationship defined by EntityReference.
        /// </summary>
        /// <typeparam name="T">The type of the entity to get the id value for.</typeparam>
        /// <param name="entityReference">The entity reference.</param>
        /// <returns>An associated id value for the relationship defined by EntityReference, 0 if none found.</returns>
        /// <remarks>
        /// Use this method when you just need the id of the related entity, but do not need to follow the
        /// relationship in code. For example, when the UI requests a drop down list to be updated. This
        /// method can avoid unneeded roundtrips to the database.
        /// </remarks>
        [MethodImpl(MethodImplOptions.NoInlining), SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "int"), SuppressMessage("Microsoft.Naming", "CA1716:IdentifiersShouldNotMatchKeywords", MessageId = "int")]
        public static int GetKeyValue<T>(this EntityReference<T> entityReference) where T : class, IEntityWithRelationships
        {
            // Only a null reference yields 0 here; a reference whose key is null also yields 0,
            // because GetFirstKeyValue returns default(int) for a null key.
            if (entityReference != null)
                return entityReference.EntityKey.GetFirstKeyValue<int>();
            return 0;
        }

        /// <summary>
        /// Determines whether the value is not null for the relationship defined by EntityReference.
        /// </summary>
        /// <typeparam name="T">The type of the entity to get the id value for.</typeparam>
        /// <param name="entityReference">The entity reference.</param>
        /// <returns>
        /// 	<c>true</c> if the value is not null for the relationship defined by EntityReference; otherwise, <c>false</c>.
        /// </returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static bool HasKeyValue<T>(this EntityReference<T> entityReference) where T : class, IEntityWithRelationships
        {
            // The key is read as int, so a related entity with id 0 counts as having no key value,
            // the same as a reference with no key.
            return entityReference != null && entityReference.EntityKey.HasNonDefaultKeyValue<int>();
        }
               
        /// <summary>
        /// Gets the entity by key.
        /// </summary>
        /// <typeparam name="T">The type of the entity.</typeparam>
        /// <param name="c">The value to find the entity by.</param>
        /// <returns>The entity from the data low if found.</returns>
        [SuppressMessage("Microsoft.Usage", "CA2214:DoNotCallOverridableMethodsInConstructors"), SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")]
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static T GetEntityByKey<T>(object c)
        {
            // The argument is typed as object but is cast to EntityKey below, so anything other
            // than an EntityKey fails with InvalidCastException rather than this exception.
            if (c == null)
                throw new ArgumentNullException("c", "c");

            // The context is never assigned, so the state manager lookup below always dereferences
            // null.
            ObjectContext iContext = null;

            EntityKey key = (EntityKey)c;

            ObjectStateEntry state;
            // An entity already tracked under this key is returned from the cache before
            // GetObjectByKey is asked, which could otherwise go to the database.
            if (iContext.ObjectStateManager.TryGetObjectStateEntry(c, out state) && state.Entity != null)
            {
                return (T)state.Entity;
            }
            else
            {
                return (T)iContext.GetObjectByKey(key);
            }
        }
    }
}
