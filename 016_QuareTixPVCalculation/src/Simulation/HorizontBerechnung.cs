/*
 * Copies a horizon given as int-to-int pairs into a SortedList, so the entries are ordered by key.
 * It then hands the list to HorizontWinkelberechnung.Get360GradHorizont and returns that call's
 * double-keyed result.
 */
using System.Collections.Generic;
using QuareTix.Simulation;

using QuareTix.SimulationGeneral;
using QuareTix.SimulationGeneral.Methods;
using System.Runtime.CompilerServices;
namespace QuareTix.PV.Calculation.Simulation
{
    public class HorizontBerechnung
    {
        public SortedList<double, double> HorizonForCalculation(Dictionary<int, int> horizonList )
        {
            SortedList <int, int> horizon = new SortedList<int, int>();
            foreach (var list in horizonList)
            {
                horizon.Add(list.Key, list.Value);
            }

            HorizontWinkelberechnung horizon360 = new HorizontWinkelberechnung();
            return horizon360.Get360GradHorizont(horizon);
        }
    }
}
