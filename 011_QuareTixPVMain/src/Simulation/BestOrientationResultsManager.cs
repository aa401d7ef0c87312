using System.Collections.Generic;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Yearly net irradiation on the module plane for each orientation of the probing grid of
    /// BestOrientationPlantBuilder: one result group per orientation, in the grid's order, whose
    /// logging carries the orientation in its signal name ("x-tilt-azimuth ...").
    /// </summary>
    public class BestOrientationResultsManager : SimulationFrameworkResultsManager
    {
        public double baseGammaSondierungX;
        public double baseGammaSondierungY;
        public double baseGammaSondierungZ;
        public double baseAlphaSondierungX;
        public double baseAlphaSondierungY;
        public double baseAlphaSondierungZ;

        private List<SimulationResult> radiationAndOrientation = new List<SimulationResult>();

        public BestOrientationResultsManager()
        {
            this.resultGroups = new List<SimulationManagerResult>();
        }

        /// <summary>
        /// Builds the result groups for the grid set in the base* fields.
        /// </summary>
        public void DefaultValuesForInternalArrays()
        {
            radiationAndOrientation = new List<SimulationResult>();
            resultGroups = new List<SimulationManagerResult>();
            foreach (double[] orientation in BestOrientationPlantBuilder.Orientations(baseGammaSondierungX, baseGammaSondierungY,
                baseGammaSondierungZ, baseAlphaSondierungX, baseAlphaSondierungY, baseAlphaSondierungZ))
            {
                string name = BestOrientationPlantBuilder.OrientationName(orientation[0], orientation[1]);
                var result = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
                var group = new SimulationManagerResult();
                group.DirectResultsList.Add(result, CalculateSum);
                group.Loggings.Add(new SimulationManagerLogging(SimDict.Reflektion[0] + name, SimDict.port_einstrahlungNettoOut,
                    name + " " + SimDict.Reflektion[0], 0));
                radiationAndOrientation.Add(result);
                resultGroups.Add(group);
            }
        }

        public List<SimulationResult> get_RadiationAndOrientation()
        {
            return radiationAndOrientation;
        }
    }
}
