/*
 * Converts between a single cell and a pack with BattReihe cells in series and BattParal strings
 * in parallel. The inherited loop counter carries a small state machine across calls within a
 * step. Pass 0 scales the cell voltage up to the pack voltage, and pass 1 scales the pack current
 * down to a cell current. Pass 2 runs only when InSOC is connected and forwards the cell state of
 * charge. A pass whose input has no new value returns Waiting without advancing, so the same pass
 * is retried on the next call.
 */
namespace QuareTix.SimulationElectricalSystems
{
  using System;
  using System.Runtime.CompilerServices;
  using QuareTix.Simulation;
  
  public class Batterienpack : Component
  {
    public Parameter<double> BattReihe;
    public Parameter<double> BattParal;
    public Port<double> OutU;
    public Port<double> InUbatt;
    public Port<double> InI;
    public Port<double> OutIbatt;
    public Port<double> InSOC;
    public Port<double> OutSOC;
    private double packVoltage;
    private double cellVoltage;
    private double packCurrent;
    private double cellCurrent;
    private double packCapacity;
    private double cellCapacity;
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    public Batterienpack(string name, SimulationInfo info) : 
        base(name, info)
    {
      this.BattReihe = new Parameter<double>(this, EncodedStrings.Get(2044));
      this.BattParal = new Parameter<double>(this, EncodedStrings.Get(2066));
      this.InUbatt = new Port<double>(this, EncodedStrings.Get(2088), info, VoltageContext.Instance, PortClassification.Input);
      this.InI = new Port<double>(this, EncodedStrings.Get(2106), info, CurrentContext.Instance, PortClassification.Input);
      this.InSOC = new Port<double>(this, EncodedStrings.Get(2116), info, SOCContext.Instance, PortClassification.Input);
      this.OutU = new Port<double>(this, EncodedStrings.Get(2130), info, VoltageContext.Instance, PortClassification.Output);
      this.OutIbatt = new Port<double>(this, EncodedStrings.Get(2142), info, CurrentContext.Instance, PortClassification.Output);
      this.OutSOC = new Port<double>(this, EncodedStrings.Get(2162), info, SOCContext.Instance, PortClassification.Output);
    }
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    protected override SimulationStatus SimulateTimeStep(ref Nullable<double> requestedStepSize, ref Nullable<double> requestedNextStepSize)
    {
      SimulationStatus status = SimulationStatus.Waiting;
      switch (this.loop)
      {
        case 0:
          if (this.InUbatt.NewValueAvailable)
          {
            this.cellVoltage = this.InUbatt.NewValue;
            // Example: a cell voltage of 3.7 with BattReihe 12 gives a pack voltage of 44.4.
            this.packVoltage = ((this.cellVoltage * this.BattReihe.Value));
            this.packCapacity = ((this.cellCapacity * this.BattParal.Value));
            this.OutU.NewValue = this.packVoltage;
            this.loop++;
            // MoreIterations asks for another call in this step, and that call enters pass 1 for
            // the current.
            status = SimulationStatus.MoreIterations;
          }
          return status;
        case 1:
          if (this.InI.NewValueAvailable)
          {
            this.packCurrent = this.InI.NewValue;
            // Example: a pack current of 20 with BattParal 4 gives 5 per cell; a BattParal of 0
            // makes the double division yield infinity or NaN.
            this.cellCurrent = ((this.packCurrent / this.BattParal.Value));
            this.OutIbatt.NewValue = this.cellCurrent;
            // Returns to pass 0 so each step takes the voltage before the current; with the cells'
            // state of charge wired in, pass 2 hands it on first.
            this.loop = this.InSOC.Connection == null ? 0 : 2;
            status = this.loop == 0 ? SimulationStatus.OK : SimulationStatus.MoreIterations;
          }
          return status;
        case 2:
          // The cells' state of charge, which follows from the cell current, is the pack's.
          if (this.InSOC.NewValueAvailable)
          {
            this.OutSOC.NewValue = this.InSOC.NewValue;
            // Resetting to 0 lets the next step start again with the voltage.
            this.loop = 0;
            status = SimulationStatus.OK;
          }
          return status;
      }
      return status;
    }
  }
}
