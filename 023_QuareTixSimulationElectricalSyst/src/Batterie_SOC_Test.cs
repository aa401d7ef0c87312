/*
 * Integrates battery power into a state of charge. Once the power input has a value in a step, it
 * adds power times the log interval, divided by 3600 and by the capacity, to the previous charge.
 * Until then it reports Waiting.
 */
namespace QuareTix.SimulationElectricalSystems
{
  using System;
  using System.Runtime.CompilerServices;
  using QuareTix.Simulation;
  
  public class Batterie_SOC_Test : Component
  {
    public Parameter<double> Kapazitaet;
    public Port<double> P_batt;
    public Port<double> SOC;
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    public Batterie_SOC_Test(string name, SimulationInfo info) : 
        base(name, info)
    {
      this.Kapazitaet = new Parameter<double>(this, EncodedStrings.Get(1994));
      this.P_batt = new Port<double>(this, EncodedStrings.Get(2018), info, PowerContext.Instance, PortClassification.Input);
      this.SOC = new Port<double>(this, EncodedStrings.Get(2034), info, SOCContext.Instance, PortClassification.Output);
    }
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    protected override SimulationStatus SimulateTimeStep(ref Nullable<double> requestedStepSize, ref Nullable<double> requestedNextStepSize)
    {
      SimulationStatus status = SimulationStatus.Waiting;
      if (this.P_batt.NewValueAvailable)
      {
        // Example: power 360 times a LogInterval of 10, over 3600, gives 1, and a capacity of 100
        // adds 0.01; negative power lowers the charge.
        this.SOC.NewValue = ((((this.P_batt.NewValue * this.info.LogInterval) / 3600) / this.Kapazitaet.Value) + this.SOC.OldValue);
        status = SimulationStatus.OK;
      }
      return status;
    }
  }
}
