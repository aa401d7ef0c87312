/*
 * Holds four timing values in public fields and turns them into SimulationInfos on request.
 */
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Main.Simulation
{
  public class SimulationFrameworkSimInfoBuilder
  {
    public double LogInterval;
    public double MinimalTimeStep;
    public double StartTime;
    public double StopTime;
    private SimulationInfos simInfos;

    public SimulationFrameworkSimInfoBuilder()
    {
      this.simInfos = null;
    }

    public SimulationInfos SimInfos
    {
      get { return this.simInfos; }
    }

    /// <summary>
    /// Each call makes a new SimulationInfos from the fields' current values, so set them first;
    /// the result is not stored in SimInfos.
    /// </summary>
    public SimulationInfos BuildSimulationInfos()
    {

      return new SimulationInfos(
   LogInterval,
   MinimalTimeStep,
   StartTime,
   StopTime
      );

    }

  }
}
