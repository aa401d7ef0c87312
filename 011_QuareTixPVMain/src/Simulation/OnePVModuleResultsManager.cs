/*
 * Sets up one result group whose logging records port_P of the first SimDict.PVGenerator entry and
 * whose direct result solarErtragWatt is paired with CalculateSum.
 */
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.ViewModels;
using QuareTix.Common.UnitConversion;

namespace QuareTix.PV.Main.Simulation
{
    public class OnePVModuleResultsManager : SimulationFrameworkResultsManager
    {
        private SimulationResult solarErtragWatt = new SimulationResult(Quantity.Energie);
        /// <summary>
        /// Reads the first logging of the first group, so it relies on the constructor having built
        /// exactly that group and logging first.
        /// </summary>
        public double[] SolarErtragWatt => resultGroups[0].Loggings[0].Values;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public OnePVModuleResultsManager()
        {
            resultGroups = new List<SimulationManagerResult>();
            var resultGroup = new SimulationManagerResult();
            resultGroup.DirectResultsList.Add(solarErtragWatt, CalculateSum);
            resultGroup.Loggings.Add(new SimulationManagerLogging(SimDict.PVGenerator[0], SimDict.port_P));
            this.resultGroups.Add(resultGroup);
        }
    }
}
