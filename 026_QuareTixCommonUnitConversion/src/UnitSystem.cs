namespace QuareTix.Common.UnitConversion
{
    using System;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using QuareTix.Common.UnitConversion.Internal;

    /// <summary>
    /// Encapsulates a measurement (eg metric, imperial, SI, etc) system which defines
    /// the list of Quantities. Each Quantity then defines a list of valid Units.
    /// </summary>
    public class UnitSystem
    {
        #region Predefined systems
        /// <summary>
        /// Internal. Computer metric/SI system. Not allowed to change.
        /// </summary>
        public static readonly UnitSystem Internes_System;

        /// <summary>
        /// SI. Not allowed to change.
        /// </summary>
        public static readonly UnitSystem SI_Groessen;

        /// <summary>
        /// PV US system. Not allowed to change.
        /// </summary>
        public static readonly UnitSystem PV_US_System;

        /// <summary>
        /// PVSOL. Not allowed to change.
        /// </summary>
        public static readonly UnitSystem PVSOL;

        /// <summary>
        /// GeoTSOL. Not allowed to change.
        /// </summary>
        public static readonly UnitSystem GeoTSOL;
        #endregion

        #region Fields
        /// <summary>
        /// This UnitSystem's ID
        /// </summary>
        public Guid ID { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] private set; }

        /// <summary>
        /// This UnitSystem's name
        /// </summary>
        public String Name { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] private set; }

        /// <summary>
        /// Indicates whether this UnitSystem may be removed. 
        /// </summary>
        public Boolean RemoveAllowed { [MethodImpl(MethodImplOptions.NoInlining)] get; [MethodImpl(MethodImplOptions.NoInlining)] private set; }
        #endregion

        #region Systemproperties
        /// <summary>
        /// Returns all Quantities (Groessen).
        /// </summary>
        /// <returns>All defined Quantities.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IEnumerable<Quantity> Groessen()
        {
            // Every system returns the same full quantity set from the repository; the list is not
            // filtered by system.
            return UnitConvert.Repository.GetQuantities();
        }
        #endregion

        #region Groesseproperties
        /// <summary>
        /// Returns the units assigned to the given quantity in this system.
        /// </summary>
        /// <param name="groesseId">The quantity id.</param>
        /// <returns>The assigned units.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IEnumerable<AssignedUnit> Systemeinheiten(Guid groesseId)
        {
            // Filtering by this system's ID and the quantity is left to the repository.
            IEnumerable<AssignedUnit> list = UnitConvert.Repository.GetAssignedUnits(ID, groesseId);
            return list;
        }
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="UnitSystem"/> class.
        /// </summary>
        /// <param name="id">The id.</param>
        /// <param name="name">The name.</param>
        /// <param name="removeAllowed">if set to <c>true</c> [remove allowed].</param>
        /// <param name="unitConverterRepository">The unit converter repository.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public UnitSystem(Guid id, String name, bool removeAllowed, IUnitConverterRepository unitConverterRepository)
        {
            // The repository argument is not stored; the instance uses the global
            // UnitConvert.Repository instead.
            ID = id;
            Name = name;
            RemoveAllowed = removeAllowed;
        }

        /// <summary>
        /// Initializes the <see cref="UnitSystem"/> class.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        static UnitSystem()
        {
            // Built-in systems have fixed ids and RemoveAllowed false; their ids must match the
            // System entries in the data file for their assigned units to be found.
            Internes_System = new UnitSystem(new Guid("{72DF9BE2-4E39-4168-ABE9-0D7813F1BD9D}"), "Internes_System", false, null);
            SI_Groessen = new UnitSystem(new Guid("{2DFE8F5F-1810-4f37-884B-FCABCF2AEE32}"), "SI_Groessen", false, null);
            PV_US_System = new UnitSystem(new Guid("{60B3CAA5-CDA8-44AA-9960-053D3165BB44}"), "PV_US_System", false, null);
            // These ids are fixed identifiers; altering one detaches the built-in system from data
            // already stored under it.
            PVSOL = new UnitSystem(new Guid("{16565F52-44F7-11DB-9BED-0002E3D84e55}"), "PVSOL", false, null);
            GeoTSOL = new UnitSystem(new Guid("{F2F1B1A8-4618-11DB-9BE8-0002E3D84E55}"), "GeoTSOL", false, null);
        }
    }
}
