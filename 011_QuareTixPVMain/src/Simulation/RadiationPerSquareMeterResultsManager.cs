/*
 * Sets up one result in area-related energy units, built by CalculateSum from the logging of port
 * strahlungsEnergieBruttoOut on SimDict.EGeneigt[0].
 */
using System.Collections.Generic;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Main.Simulation
{
  public class RadiationPerSquareMeterResultsManager : SimulationFrameworkResultsManager
  {
    private SimulationResult radiation;
    /// <summary>
    /// Gives out the result object itself rather than a converted number, so callers choose the
    /// unit.
    /// </summary>
    public SimulationResult Radiation { get { return this.radiation; } }

    public RadiationPerSquareMeterResultsManager()
    {
      this.radiation = new SimulationResult(QuareTix.Common.UnitConversion.Quantity.FlaechenbezogeneEnergie);
      this.resultGroups = new List<SimulationManagerResult>();

      SimulationManagerResult results = new SimulationManagerResult();
      results.DirectResultsList.Add(this.radiation, CalculateSum);
      results.Loggings.Add(new SimulationManagerLogging(SimDict.EGeneigt[0], SimDict.port_strahlungsEnergieBruttoOut, 0));
      this.resultGroups.Add(results);

    }
  }
}
