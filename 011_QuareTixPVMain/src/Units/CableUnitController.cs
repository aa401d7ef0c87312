/*
 * Holds two fixed tables of cable cross-sections, one metric and one in American Wire Gauge, each
 * pairing an area in square millimeters with the label shown in the user interface. Every public
 * member picks its table by calling UnitSystems.UnitSystemIsWithAwg() each time it runs, so the
 * same index or value can resolve differently after the unit system changes. Callers fill a
 * selection from QuerschnitteGUI, turn a chosen index back into millimeters, and snap any area to
 * the nearest listed size.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;

namespace QuareTix.PV.Main.Units
{
    public class CableUnitController
    {
        private readonly List<InternalCrossSectionHelper> _crossSectionHelperListMetric;
        private readonly List<InternalCrossSectionHelper> _crossSectionHelperListAmericanWireGauge;

        public CableUnitController()
        {
            _crossSectionHelperListMetric = new List<InternalCrossSectionHelper>();
            
            // Metric labels are formatted with the current culture, so 2.5 appears as "2,5 mm²"
            // under a culture that uses a decimal comma.
            var crossectionsArray = new[] {2.5, 4, 6, 10, 16, 25, 35, 50, 70, 95, 120, 150, 185, 240, 300, 400, 500};
            foreach (var valueInMilimeter in crossectionsArray)
            {
                _crossSectionHelperListMetric.Add(new InternalCrossSectionHelper
                    {
                        mmCrossSection = valueInMilimeter,
                        guiCrossSection = valueInMilimeter.ToString(CultureInfo.CurrentCulture) + " mm²"
                    });
            }

            _crossSectionHelperListAmericanWireGauge = new List<InternalCrossSectionHelper>();

            // This array and sizes are paired by position and both hold 13 entries; counter walks
            // sizes in step with the loop, so the first area gets "14 AWG".
            var crossectionArrayInMm = new double[] {2.08, 3.3, 5.26, 8.3, 13.2, 21.1, 26.6, 33.6, 42.4, 53.4, 67.4, 85, 107.2};
            var sizes = new string[]
                        {
                            "14 AWG",
                            "12 AWG",
                            "10 AWG",
                            "8 AWG",
                            "6 AWG",
                            "4 AWG",
                            "3 AWG",
                            "2 AWG",
                            "1 AWG",
                            "1/0 AWG",
                            "2/0 AWG",
                            "3/0 AWG",
                            "4/0 AWG"
                        };
            var counter = 0;
            foreach (var valueInMilimeter in crossectionArrayInMm)
            {
                _crossSectionHelperListAmericanWireGauge.Add(new InternalCrossSectionHelper
                    {
                        mmCrossSection = valueInMilimeter,
                        guiCrossSection = "A.W.G.: " + sizes[counter]
                    });
                counter ++;
            }
        }

        public string[] QuerschnitteGUI
        {
            get
            {
                return UnitSystems.UnitSystemIsWithAwg()
                        ? _crossSectionHelperListAmericanWireGauge.Select(a => a.guiCrossSection).ToArray()
                        : _crossSectionHelperListMetric.Select(a => a.guiCrossSection).ToArray();
            }
        }

        public string GetGuiCrossSection(double mmCrossSection)
        {
            return GetNearestFixedCrossSectionsHelper(mmCrossSection).guiCrossSection;
        }

        /// <summary>
        /// The index is a position in the table that is active right now, as listed by
        /// QuerschnitteGUI. An index read against the other table gives a different size, and an
        /// index out of range throws.
        /// </summary>
        public double GetMilimeterValueValueFromList(int indexOfCrossectionList)
        {
            var listOfRightUnitSystem = UnitSystems.UnitSystemIsWithAwg()
                                            ? _crossSectionHelperListAmericanWireGauge
                                            : _crossSectionHelperListMetric;
            return listOfRightUnitSystem[indexOfCrossectionList].mmCrossSection;
        }

        public double GetNearestMilimeterValueForCurrenUnitSystem(double currentCrossSection)
        {
            return GetNearestFixedCrossSectionsHelper(currentCrossSection).mmCrossSection;
        }

        private InternalCrossSectionHelper GetNearestFixedCrossSectionsHelper(double currentCrossSection)
        {
            var listOfRightUnitSystem = UnitSystems.UnitSystemIsWithAwg()
                                            ? _crossSectionHelperListAmericanWireGauge
                                            : _crossSectionHelperListMetric;
            // The nearest size is chosen by absolute difference. With metric active, 20 is 4 away
            // from 16 and 5 away from 25, so 16 wins. On an exact tie IndexOf returns the first
            // minimum, which is the smaller size because both tables ascend: 20.5 gives 16.
            var differences = listOfRightUnitSystem.Select(d => Math.Abs(d.mmCrossSection - currentCrossSection)).ToList();
            return listOfRightUnitSystem[differences.IndexOf(differences.Min())];
        }

        private class InternalCrossSectionHelper
        {
            public double mmCrossSection;
            public string guiCrossSection;
        }
    }
}
