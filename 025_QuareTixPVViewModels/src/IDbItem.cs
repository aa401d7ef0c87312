/*
 * Declares the settable identity, naming, availability and access flags for database-backed items,
 * which carry two separate Guid keys.
 */
using System;

namespace QuareTix.PV.ViewModels
{
    public interface IDbItem
    {
        bool IsUserDefined { get; set; }
        bool IsReadOnly { get; set; }
        string Name { get; set; }
        Guid ListableItemId { get; set; }
        Guid ID { get; set; }
        bool IsAvailable { get; set; }
    }
}
