using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.Units
{
    /// <summary>
    /// The unit systems the program offers (regional settings, ini) and the one chosen. Choosing one
    /// also selects its unit system of the unit conversion (UnitConvert.CurrentSystem), which turns
    /// SI values into user values.
    /// </summary>
    public static class UnitSystems
    {
        private static UnitSystem _current;

        public static List<UnitSystem> Systems { get; } = new List<UnitSystem>
        {
            new UnitSystem(UnitEnum.PVexpress, QuareTix.Common.UnitConversion.UnitSystem.PVSOL),
            new UnitSystem(UnitEnum.US, QuareTix.Common.UnitConversion.UnitSystem.PV_US_System),
            new UnitSystem(UnitEnum.USmetric, QuareTix.Common.UnitConversion.UnitSystem.SI_Groessen)
        };

        /// <summary>Id of the chosen system; an unknown id chooses the first system.</summary>
        public static Guid CurrentSystemId
        {
            get { return Current.ID; }
            set
            {
                _current = Systems.FirstOrDefault(s => s.ID == value) ?? Systems[0];
                if (UnitConvert.Repository != null)
                {
                    UnitConvert.CurrentSystem = UnitConvert.Repository.GetSystem(_current.ID);
                }
            }
        }

        public static UnitEnum CurrentSystem => Current.System;

        /// <summary>Cable cross sections are given in A.W.G. in the US system.</summary>
        public static bool UnitSystemIsWithAwg()
        {
            return CurrentSystem == UnitEnum.US;
        }

        private static UnitSystem Current => _current ?? Systems[0];
    }

    /// <summary>A unit system offered by the program: its kind and the unit conversion's system.</summary>
    public class UnitSystem
    {
        public UnitSystem(UnitEnum system, QuareTix.Common.UnitConversion.UnitSystem conversionSystem)
        {
            System = system;
            ID = conversionSystem.ID;
            Name = conversionSystem.Name;
        }

        public Guid ID { get; }

        public string Name { get; }

        public UnitEnum System { get; }

        public override string ToString()
        {
            return Name;
        }
    }
}
