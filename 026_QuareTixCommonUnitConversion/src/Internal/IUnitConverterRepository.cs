using System;
using System.Collections.Generic;

namespace QuareTix.Common.UnitConversion.Internal
{
    /// <summary>
    /// The unit store that <see cref="UnitConvert.Repository"/> holds: units, quantities, unit
    /// systems and the units assigned to each quantity within a system.
    /// </summary>
    public interface IUnitConverterRepository
    {
        IEnumerable<Unit> GetUnits();
        Unit GetUnit(Guid id);
        Unit GetUnit(string unit);
        void SaveUnit(Unit unit);
        void RemoveUnit(Guid id);

        IEnumerable<Quantity> GetQuantities();
        Quantity GetQuantity(Guid id);
        void SaveQuantity(Quantity quantity);
        void RemoveQuantity(Guid id);

        IEnumerable<UnitSystem> GetSystems();
        UnitSystem GetSystem(Guid id);
        void SaveSystem(UnitSystem system);
        void DeleteSystem(Guid selectedSystem);
        void SetSystemProtection(Guid system, bool isProtected);
        void ChangeSystemName(Guid system, string newName);

        IEnumerable<AssignedUnit> GetAssignedUnits(Guid system, Guid quantity);
        AssignedUnit GetAssignedUnit(Guid system, Guid quantity, Guid unit);
        IEnumerable<Unit> GetNotAssignedUnits(Guid system, Guid quantity);
        Unit GetStandardUnit(Guid system, Guid quantity);
        void FlipStandardUnit(AssignedUnit assignedUnit);
        void AssignUnit(Guid system, Guid quantity, Guid unit, bool isStandard);
        void DetachUnit(AssignedUnit assignedUnit);
        void SaveAssignedUnits();
    }
}
