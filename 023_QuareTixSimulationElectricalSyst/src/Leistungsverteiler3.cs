/*
 * Splits incoming electrical power over three outputs in proportion to their nominal powers,
 * Pnenn1 to Pnenn3. Initialise sums the nominal powers once. Within each step, pass 0 of the
 * inherited loop counter forwards the input voltage unchanged. Pass 1 then turns the input current
 * into three output currents through DistributePower, which reads the stored voltage and current.
 * Each pass returns Waiting until its input has a new value.
 */
namespace QuareTix.SimulationElectricalSystems
{
  using System;
  using System.Runtime.CompilerServices;
  using QuareTix.Simulation;
  
  public class Leistungsverteiler3 : Component
  {
    public Parameter<double> Pnenn1;
    public Parameter<double> Pnenn2;
    public Parameter<double> Pnenn3;
    public Port<double> InI;
    public Port<double> InU;
    public Port<double> OutU;
    public Port<double> OutI1;
    public Port<double> OutI2;
    public Port<double> OutI3;
    private double inputCurrent;
    private double outputCurrent1;
    private double outputCurrent2;
    private double outputCurrent3;
    private double voltage;
    private double totalPower;
    private double nominalPowerSum;
    private double power1;
    private double power2;
    private double power3;
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    public Leistungsverteiler3(string name, SimulationInfo info) : 
        base(name, info)
    {
      this.Pnenn1 = new Parameter<double>(this, EncodedStrings.Get(1872));
      this.Pnenn2 = new Parameter<double>(this, EncodedStrings.Get(1888));
      this.Pnenn3 = new Parameter<double>(this, EncodedStrings.Get(1904));
      this.InI = new Port<double>(this, EncodedStrings.Get(1920), info, CurrentContext.Instance, PortClassification.Input);
      this.InU = new Port<double>(this, EncodedStrings.Get(1930), info, VoltageContext.Instance, PortClassification.Input);
      this.OutU = new Port<double>(this, EncodedStrings.Get(1940), info, VoltageContext.Instance, PortClassification.Output);
      this.OutI1 = new Port<double>(this, EncodedStrings.Get(1952), info, CurrentContext.Instance, PortClassification.Output);
      this.OutI2 = new Port<double>(this, EncodedStrings.Get(1966), info, CurrentContext.Instance, PortClassification.Output);
      this.OutI3 = new Port<double>(this, EncodedStrings.Get(1980), info, CurrentContext.Instance, PortClassification.Output);
    }
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    private void DistributePower()
    {
      // Example: 48 times 10 gives 480. With nominal powers 1000, 2000 and 1000 (sum 4000), the
      // shares are 120, 240 and 120. Dividing by 48 yields currents of 2.5, 5 and 2.5, so the
      // input current is split in the nominal ratio.
      this.totalPower = (this.voltage * this.inputCurrent);
      this.power1 = (((this.totalPower * this.Pnenn1.Value) / this.nominalPowerSum));
      this.power2 = (((this.totalPower * this.Pnenn2.Value) / this.nominalPowerSum));
      this.power3 = (((this.totalPower * this.Pnenn3.Value) / this.nominalPowerSum));
      // A voltage of 0 makes each share 0 and these divisions 0/0, giving NaN currents; a
      // nominalPowerSum of 0 likewise gives NaN or infinite shares above.
      this.outputCurrent1 = ((this.power1 / this.voltage));
      this.outputCurrent2 = ((this.power2 / this.voltage));
      this.outputCurrent3 = ((this.power3 / this.voltage));
    }
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    protected override SimulationStatus SimulateTimeStep(ref Nullable<double> requestedStepSize, ref Nullable<double> requestedNextStepSize)
    {
      SimulationStatus status = SimulationStatus.Waiting;
      switch (this.loop)
      {
        case 0:
          if (this.InU.NewValueAvailable)
          {
            this.voltage = this.InU.NewValue;
            // The voltage is passed on before the current is read, so components fed by OutU can
            // work out their current and return it within the same step.
            this.OutU.NewValue = this.voltage;
            this.loop++;
            status = SimulationStatus.MoreIterations;
          }
          return status;
        case 1:
          if (this.InI.NewValueAvailable)
          {
            this.inputCurrent = this.InI.NewValue;
            this.DistributePower();
            this.OutI1.NewValue = this.outputCurrent1;
            this.OutI2.NewValue = this.outputCurrent2;
            this.OutI3.NewValue = this.outputCurrent3;
            this.loop = 0;
            status = SimulationStatus.OK;
          }
          return status;
      }
      return status;
    }
    
    [MethodImpl(MethodImplOptions.NoInlining)]
    protected override void Initialise()
    {
      base.Initialise();
      // The sum is computed only here, so DistributePower relies on Initialise having run, and it
      // does not pick up later changes to the nominal powers.
      this.nominalPowerSum = ((this.Pnenn1.Value + this.Pnenn2.Value) + this.Pnenn3.Value);
    }
  }
}
