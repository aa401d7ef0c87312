using System;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Data;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.DB
{
    /// <summary>
    /// Convenience extension methods for EntityKey.
    /// </summary>
    internal static class EntityKeyExtensions
    {
        /// <summary>
        /// Gets a typed id value for an EntityKey.
        /// </summary>
        /// <typeparam name="T">The data type of the id value.</typeparam>
        /// <param name="key">The EntityKey to get the value from.</param>
        /// <returns>The id value of EntityKey, or 0 (cast to T) if key is null.</returns>
        /// <remarks>
        /// This method assumes that there is only one key element in the EntityKey.
        /// </remarks>
        [MethodImpl(MethodImplOptions.NoInlining), SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "T")]
        public static T GetFirstKeyValue<T>(this EntityKey key)
        {
            // Only the first key member is read, so for a composite key the other members are
            // ignored; the cast to T throws InvalidCastException when the stored type differs, for
            // example a long key read as int.
            if (key != null && key.EntityKeyValues != null && key.EntityKeyValues.Length > 0)
                return (T)key.EntityKeyValues.First().Value;
            else
                return default(T);
        }

        /// <summary>
        /// Determines whether the key value for an EntityKey differs from the default value.
        /// </summary>
        /// <typeparam name="T">The data type of the id value.</typeparam>
        /// <param name="key">The key to get the value from.</param>
        /// <returns>
        /// 	<c>true</c> if the key value for an EntityKey differs from the default value; otherwise, <c>false</c>.
        /// </returns>
        /// <remarks>
        /// This method assumes that there is only one key element in the EntityKey.
        /// </remarks>
        [SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "T"), MethodImpl(MethodImplOptions.NoInlining)]
        public static bool HasNonDefaultKeyValue<T>(this EntityKey key)
        {
            // A null key or a key without values yields default(T) and therefore reports false.
            T v = key.GetFirstKeyValue<T>();
            // Equals is called on v, so a reference type T whose default is null would throw here
            // when the key is missing.
            return !v.Equals(default(T));
        }

        /// <summary>
        /// Sets the value of an EntityKey element.
        /// </summary>
        /// <typeparam name="T">The data type of the id value.</typeparam>
        /// <param name="key">The key to set the value for.</param>
        /// <param name="value">The value to set.</param>
        /// <remarks>
        /// This method assumes that there is only one key value in EntityKey.
        /// </remarks>
        [MethodImpl(MethodImplOptions.NoInlining), SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "T")]
        public static void SetFirstKeyValue<T>(this EntityKey key, T value)
        {
            // Missing keys or keys without values are ignored silently; only the first member is
            // overwritten, whatever the key's length.
            if (key != null && key.EntityKeyValues != null && key.EntityKeyValues.Length > 0)
                key.EntityKeyValues.First().Value = value;
        }
    }
}
