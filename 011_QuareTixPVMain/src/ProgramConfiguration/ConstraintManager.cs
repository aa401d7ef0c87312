using System;
using System.Collections.Generic;
using QuareTix.PV.Contracts;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.ProgramConfiguration
{
	/// <summary>
	/// Programmkonfigurationsmanager
	/// </summary>
	public class ConstraintManager : IConstraintManager
	{
        /// <summary>
        /// Gets the constraint manager items.
        /// </summary>
        /// <value>The constraint manager items.</value>
        public Dictionary<Guid, IConstraintManagerItem> ConstraintManagerItems { get; set; }

        /// <summary>
        /// Gets a value indicating whether this instance is registered.
        /// </summary>
        /// <value>
        /// <c>true</c> if this instance is registered; otherwise, <c>false</c>.
        /// </value>
        public bool IsRegistered { get; set; }

        /// <summary>
        /// Determines whether this instance can edit tarifs.
        /// </summary>
        /// <returns>
        /// 	<c>true</c> if this instance can edit tarifs; otherwise, <c>false</c>.
        /// </returns>
        public bool CanEditTarifs()
        {
            // Always returns true, whatever the registration state.
            return true;
        }

        /// <summary>
        /// Gets the item.
        /// </summary>
        /// <param name="productTypeID">The product type ID.</param>
        /// <returns>IConstraintManagerItem.</returns>
        public IConstraintManagerItem GetItem(Guid productTypeID)
        {
            // An unknown product type gives null instead of throwing.
            return ConstraintManagerItems.ContainsKey(productTypeID) ? ConstraintManagerItems[productTypeID] : null;
        }

        /// <summary>
        /// Determines whether the product type is valid.
        /// </summary>
        /// <param name="productTypeId">The product type id.</param>
        /// <returns><c>true</c> if [is product type valide] [the specified product type]; otherwise, <c>false</c>.</returns>
        public bool IsProductTypeAllowed(Guid productTypeId)
        {
            // A product type is allowed only when it has a registered constraint item.
            return ConstraintManagerItems.ContainsKey(productTypeId);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ConstraintManager"/> class.
        /// </summary>
        public ConstraintManager()
		{
            // Starts empty, so no product type is allowed until items are added.
            ConstraintManagerItems = new Dictionary<Guid, IConstraintManagerItem>();
        }
	}
}
