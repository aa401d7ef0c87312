/*
 * Holds the unit catalogue in memory: units, quantities and unit systems keyed by Guid, plus a
 * list of assigned units that link a system, a quantity and a unit with a standard flag. The
 * constructor loads all four collections through an XML data access object. Most changes edit the
 * in-memory collection and then write the whole collection back. AssignUnit and DetachUnit change
 * only memory, so callers persist them with SaveAssignedUnits. Removing a unit, quantity or system
 * also drops the assignments that refer to it.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.Common.UnitConversion.Internal
{
    public class UnitConverterRepository: IUnitConverterRepository
    {
        #region fields
        private readonly IDataAccess fDataAccess;
        private readonly IDictionary<Guid, Unit> fUnits;
        private readonly IDictionary<Guid, Quantity> fQuantities;
        private readonly IDictionary<Guid, UnitSystem> fSystems;
        private readonly IList<AssignedUnit> fAssignedUnits;
        #endregion

        #region constructor

        /// <summary>
        /// Konstruktor
        /// </summary>
        /// <param name="databasePath">Pfad zur Datenbank</param>
        public UnitConverterRepository(string databasePath)
        {
            fDataAccess = new XmlDataAccess();
            fDataAccess.Init(databasePath);
            fUnits = fDataAccess.LoadUnits();
            fQuantities = fDataAccess.LoadQuantities();
            // Systems and assignments are loaded after units and quantities, and the repository
            // itself is handed to both loaders.
            fSystems = fDataAccess.LoadSystems(this);
            fAssignedUnits = fDataAccess.LoadAssignedUnits(this);
        }
        #endregion

        #region units

        public IEnumerable<Unit> GetUnits()
        {
            return fUnits.Values;
        }

        public Unit GetUnit(Guid id)
        {
            return fUnits[id];
        }

        public void SaveUnit(Unit unit)
        {
            // Removing before adding turns the save into insert-or-update for the same ID, where a
            // plain Add would throw on an existing key.
            if (fUnits.ContainsKey(unit.ID))
            {
                fUnits.Remove(unit.ID);
            } 
            fUnits.Add(unit.ID, unit);
            fDataAccess.SaveUnits(fUnits);
        }

        public void RemoveUnit(Guid id)
        {
            fUnits.Remove(id);
            // alle Zuordnungen auch entfernen
            var list = fAssignedUnits.Where(x => x.UnitId == id).ToList();
            // The matches are copied with ToList first, because removing from fAssignedUnits while
            // enumerating the live Where query would break the enumeration.
            foreach (var cu in list)
            {
                fAssignedUnits.Remove(cu);
            }
            fDataAccess.SaveUnits(fUnits);
            fDataAccess.SaveAssignedUnits(fAssignedUnits);
        }

        #endregion

        #region quantities

        public IEnumerable<Quantity> GetQuantities()
        {
            return fQuantities.Values;
        }

        public Quantity GetQuantity(Guid id)
        {
            return fQuantities[id];
        }

        public void SaveQuantity(Quantity quantity)
        {
            if (fQuantities.ContainsKey(quantity.ID))
            {
                fQuantities.Remove(quantity.ID);
            }
            fQuantities.Add(quantity.ID, quantity);
            fDataAccess.SaveQuantities(fQuantities);
        }

        public void RemoveQuantity(Guid id)
        {
            fQuantities.Remove(id);
            // alle Zuordnungen auch entfernen
            var list = fAssignedUnits.Where(x => x.QuantityId == id).ToList();
            foreach (var cu in list)
            {
                fAssignedUnits.Remove(cu);
            }
            fDataAccess.SaveQuantities(fQuantities);
            fDataAccess.SaveAssignedUnits(fAssignedUnits);
        }
        #endregion

        #region unit systems

        public IEnumerable<UnitSystem> GetSystems()
        {
            return fSystems.Values;
        }

        public UnitSystem GetSystem(Guid id)
        {
            return fSystems[id];
        }

        public IEnumerable<AssignedUnit> GetAssignedUnits(Guid system, Guid quantity)
        {
            // The query is lazy, so it is evaluated on enumeration and reflects assignments added
            // or removed after the call.
            return fAssignedUnits.Where(x => x.SystemId.Equals(system) && x.QuantityId.Equals(quantity));
        }

        public AssignedUnit GetAssignedUnit(Guid system, Guid quantity, Guid unit)
        {
            return fAssignedUnits.Where(x => x.SystemId.Equals(system) && x.QuantityId.Equals(quantity) && x.UnitId.Equals(unit)).FirstOrDefault();
        }

        public IEnumerable<Unit> GetNotAssignedUnits(Guid system, Guid quantity)
        {
            var dimOfQuantity = fQuantities[quantity].Dimension;
            // A unit is offered when its Dimension equals the quantity's (all seven exponents
            // compared in order) and it has no assignment yet for this system and quantity.
            return fUnits.Values.Where(x => dimOfQuantity.Equals(x.Dimension) && GetAssignedUnit(system, quantity, x.ID) == null);
        }

        public Unit GetStandardUnit(Guid system, Guid quantity)
        {
            var standardForQuantity = fAssignedUnits.Where(x => x.SystemId == system && x.QuantityId == quantity);
            // Exactly one assignment wins regardless of its flag. With several, the first flagged
            // IsStandard is taken, and with none flagged, or no assignments at all, an
            // ArgumentException is thrown.
            if (standardForQuantity.Count() ==1) return standardForQuantity.FirstOrDefault().Unit;
            var standardForQuantityAndIsStandard = standardForQuantity.Where(i => i.IsStandard == true).FirstOrDefault();
            if (standardForQuantityAndIsStandard == null)
                throw new ArgumentException(
                    string.Format(
                        "Ups: Besonderer Fehler entdeckt; keine Standardeinheit für {0} in System {1} bestimmbar",
                        fQuantities[quantity].Name, fSystems[system].Name));
            return standardForQuantityAndIsStandard.Unit;
        }

        public Unit GetUnit(string unit)
        {
            return fUnits.Values.Where(x => x.Symbol.Equals(unit)).FirstOrDefault();
        }

        public void SetSystemProtection(Guid system, bool isProtected)
        {
            var old = fSystems[system];
            // z.B. removeAllowed ist konträr zu isProtected
            var newSystem = new UnitSystem(old.ID, old.Name, !isProtected, this );
            fSystems[system] = newSystem;
            fDataAccess.SaveSystems(fSystems);
        }

        public void ChangeSystemName(Guid system, string newName)
        {
            var old = fSystems[system];
            var newSystem = new UnitSystem(old.ID, newName, old.RemoveAllowed, this) ;
            fSystems[system] = newSystem;
            fDataAccess.SaveSystems(fSystems);
        }

        public void FlipStandardUnit(AssignedUnit assignedUnit)
        {
            // The set holds the other assignments of the same system and quantity. Example: A is
            // standard and B is not; flipping B makes B true and clears A, and flipping B again
            // makes B false and sets A true. When there are no other assignments, the flag is
            // forced to false first, so the toggle always makes a sole assignment standard.
            var standardForQuantity = fAssignedUnits.Where(x => x.SystemId.Equals(assignedUnit.SystemId) && x.QuantityId.Equals(assignedUnit.QuantityId) && !x.UnitId.Equals(assignedUnit.UnitId));
            // Berechnung für den Wert VOR der Umschaltung
            if (standardForQuantity.Count() == 0) assignedUnit.IsStandard = false;
            // Umschaltung mit Test
            assignedUnit.IsStandard = !assignedUnit.IsStandard;
            // jetzt ist  assignedUnit.IsStandard  == true : dann den alten Standard löschen 
            if (assignedUnit.IsStandard)
            {
                foreach (var au in standardForQuantity)
                {
                    au.IsStandard = false;
                }
            }
            else
            {
                // At least one other assignment exists here, since with none the flag was forced
                // to become true, so FirstOrDefault returns an entry.
                standardForQuantity.FirstOrDefault().IsStandard = true;
            }
            SaveAssignedUnits();
        }

        public void SaveSystem(UnitSystem system)
        {
            if (fSystems.ContainsKey(system.ID))
            {
                fSystems.Remove(system.ID);
            }
            fSystems.Add(system.ID, system);
            fDataAccess.SaveSystems(fSystems);
        }

        public void AssignUnit(Guid system, Guid quantity, Guid unit, bool isStandard)
        {
            // Only the in-memory list changes. No check prevents a duplicate system, quantity and
            // unit triple or a second standard.
            fAssignedUnits.Add(new AssignedUnit(system, quantity, unit,isStandard));
        }

        public void DetachUnit(AssignedUnit assignedUnit)
        {
            // The entry is matched by its three ids, not by reference, so a different instance
            // with equal ids detaches the stored one.
            var toDetach = fAssignedUnits.Where(x => x.SystemId.Equals(assignedUnit.SystemId) && x.QuantityId.Equals(assignedUnit.QuantityId) && x.UnitId.Equals(assignedUnit.UnitId)).FirstOrDefault();
            fAssignedUnits.Remove(toDetach);
        }

        public void DeleteSystem(Guid selectedSystem)
        {
            // alle Zuordnungen auch entfernen
            var list = fAssignedUnits.Where(x => x.SystemId == selectedSystem).ToList();
            foreach (var cu in list)
            {
                fAssignedUnits.Remove(cu);
            }
            // The system's assignments are removed before the system itself, and then both
            // collections are written.
            fSystems.Remove(selectedSystem);
            fDataAccess.SaveAssignedUnits(fAssignedUnits);
            fDataAccess.SaveSystems(fSystems);
        }

        public void SaveAssignedUnits()
        {
            fDataAccess.SaveAssignedUnits(fAssignedUnits);
        }
        #endregion

    }

}
