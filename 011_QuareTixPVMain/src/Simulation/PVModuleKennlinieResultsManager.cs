/*
 * Registers two voltage results, Uo and UMpp, each in its own result group that pairs a
 * SimulationResult with GetValue and with one logging of a port on SimDict.PVGenerator[0]. The Uo
 * and UMpp properties read those results back, converted to the current unit system.
 */
using System.Collections.Generic;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation.Simulation;


namespace QuareTix.PV.Main.Simulation
{

  public class PVModuleKennlinieResultsManager : SimulationFrameworkResultsManager
  {

    private SimulationResult r_Uo;
    private SimulationResult r_Umpp;

    public double Uo { get { return this.r_Uo.ValueInCurrentUnitSystemAsDouble(QuareTix.Common.UnitConversion.Quantity.Spannung); } }
    public double UMpp { get { return this.r_Umpp.ValueInCurrentUnitSystemAsDouble(QuareTix.Common.UnitConversion.Quantity.Spannung); } }

    public PVModuleKennlinieResultsManager()
    {

      this.r_Uo = new SimulationResult(QuareTix.Common.UnitConversion.Quantity.Spannung);
      this.r_Umpp = new SimulationResult(QuareTix.Common.UnitConversion.Quantity.Spannung);
      this.resultGroups = new List<SimulationManagerResult>();

      // UOC (avg value)
      SimulationManagerResult resultUo = new SimulationManagerResult();
      resultUo.DirectResultsList.Add(this.r_Uo, GetValue);
      resultUo.Loggings.Add(new SimulationManagerLogging(SimDict.PVGenerator[0], string.Concat("", SimDict.port_part_OutU0), 2));
      this.resultGroups.Add(resultUo);

      // UMpp (avg value)
      SimulationManagerResult resultUmpp = new SimulationManagerResult();
      resultUmpp.DirectResultsList.Add(this.r_Umpp, GetValue);
      resultUmpp.Loggings.Add(new SimulationManagerLogging(SimDict.PVGenerator[0], string.Concat("", SimDict.port_part_OutUmpp), 2));
      this.resultGroups.Add(resultUmpp);

    }

    public void GetValue(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
    {
      // Keeps only the first sample of the group's single logging and ignores time, so a logging
      // with no values throws here. For example, logged values {0.61, 0.60} give 0.61.
      resultRef.YearlyValueSI = values[0].Values[0];
    }


  }
}
