using System;
using System.Collections.Generic;

namespace QuareTix.Common.UnitConversion.Internal
{
    /// <summary>
    /// Persistence of the unit store; <see cref="XmlDataAccess"/> keeps it in one XML file.
    /// </summary>
    internal interface IDataAccess
    {
        void Init(string databaseFile);
        Dictionary<Guid, Unit> LoadUnits();
        void SaveUnits(IDictionary<Guid, Unit> units);
        Dictionary<Guid, Quantity> LoadQuantities();
        void SaveQuantities(IDictionary<Guid, Quantity> quantities);
        IDictionary<Guid, UnitSystem> LoadSystems(IUnitConverterRepository unitConverterRepository);
        void SaveSystems(IDictionary<Guid, UnitSystem> systems);
        IList<AssignedUnit> LoadAssignedUnits(IUnitConverterRepository unitConverterRepository);
        void SaveAssignedUnits(IList<AssignedUnit> assignedUnits);
    }
}
