namespace QuareTix.Common.UnitConversion.Internal
{
    using System;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// This is a mapping class for holding and retrieving values from the
    /// AssignedUnits table. The database defines valid relationships between
    /// Systems, Groessen and Einheits.
    /// </summary>
    public class AssignedUnit
    {
        /// <summary>
        /// Gets the system id.
        /// </summary>
        /// <value>The system id.</value>
        public Guid SystemId { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }

        /// <summary>
        /// Gets the quantity id.
        /// </summary>
        /// <value>The quantity id.</value>
        public Guid QuantityId { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }

        /// <summary>
        /// Gets the unit id.
        /// </summary>
        /// <value>The unit id.</value>
        public Guid UnitId { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is standard.
        /// </summary>
        /// <value>
        /// <c>true</c> if this instance is standard; otherwise, <c>false</c>.
        /// </value>
        public bool IsStandard { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] set; }

        /// <summary>
        /// Gets the unit.
        /// </summary>
        /// <value>The unit.</value>
        public Unit Unit
        {
            // Resolved on every read through the global repository, so the result follows the
            // repository's current contents rather than a reference held here.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return UnitConvert.Repository.GetUnit(UnitId); }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="AssignedUnit"/> class.
        /// </summary>
        /// <param name="system">The system.</param>
        /// <param name="quantity">The quantity.</param>
        /// <param name="unit">The unit.</param>
        /// <param name="isStandard">if set to <c>true</c> the unit is the standard unit.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public AssignedUnit(Guid system, Guid quantity, Guid unit, bool isStandard)
        {
            // Only the three ids are stored; the unit itself is looked up lazily by the Unit
            // property.
            SystemId = system;
            QuantityId = quantity;
            UnitId = unit;
            // Nothing here enforces that a system and quantity pair has just one standard unit;
            // that rule, if kept, lives with the callers.
            IsStandard = isStandard;
        }
    }
}
