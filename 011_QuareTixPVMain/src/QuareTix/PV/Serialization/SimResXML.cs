/*
 * Reads a simulation result file saved as XML and rebuilds a SimulationResults object from it.
 * LoadResults deserializes the file into the SimResultsXML type and checks that a model string and
 * meteo results are present. It then copies each result group, member by member, through
 * setSimRes, which moves one yearly value and its monthly values into the matching target series.
 * The per-item groups (PV modules, inverters, clusters and energy balances) are cleared and
 * rebuilt in file order. Cluster loading also depends on the off-grid flag of the global model
 * instance.
 */
using System;
using System.Linq;
using QuareTix.PV.Main;
using QuareTix.PV.Main.Simulation;
using System.Xml.Serialization;
using System.IO;
using QuareTix.Common;

namespace QuareTix.PV.Serialization
{
  internal class SimResXML
  {
    /// <summary>
    /// Always returns a SimulationResults instance. The three early exits (no file, empty model
    /// string, no meteo results) hand back a fresh, unfilled instance, so a caller cannot tell
    /// these cases apart by the result.
    /// </summary>
    internal SimulationResults LoadResults(string filename)
    {
      if (!File.Exists(filename))
        return new SimulationResults();

      SimResultsXML sim = new SimResultsXML();
      // The using block closes the reader before any of the checks below run.
      using (TextReader reader = new StreamReader(filename))
      {
        XmlSerializer xmlser = new XmlSerializer(typeof(SimResultsXML));
        // The as cast gives null rather than throwing if the deserialized root is of another type.
        sim = xmlser.Deserialize(reader) as SimResultsXML;
      }
   
      // IsEmpty comes from QuareTix.Common. A file without a model string is treated as holding no
      // usable results.
      if (sim.ModelString.IsEmpty())
        return new SimulationResults();

      if (sim.MeteoResults == null)
        return new SimulationResults();

      SimulationResults simRes = new SimulationResults();
      simRes.ModelString = sim.ModelString;
      // Both null and empty map to String.Empty, so this target is never left null here.
      simRes.ModelStringWithoutShadow = (String.IsNullOrEmpty(sim.ModelStringWithoutShadow)) ? String.Empty : sim.ModelStringWithoutShadow;

      // SimResults
      setSimRes(sim.MeteoResults.EinstrahlungHor, simRes.ResultsMeteo.EinstrahlungHor);
      setSimRes(sim.MeteoResults.Aussentemperatur, simRes.ResultsMeteo.Aussentemperatur);


      // Verbrauch
      setSimRes(sim.VerbrauchResults.Eigenverbrauch, simRes.ResultsVerbrauch.Eigenverbrauch);
      // Each call copies one group member. A member missing from the file zeroes its target
      // instead of leaving an earlier value in place.
      setSimRes(sim.VerbrauchResults.Verbrauch, simRes.ResultsVerbrauch.Verbrauch);
      setSimRes(sim.VerbrauchResults.VerbrauchGeregelt, simRes.ResultsVerbrauch.VerbrauchGeregelt);
      setSimRes(sim.VerbrauchResults.Netzbezug, simRes.ResultsVerbrauch.Netzbezug);
      setSimRes(sim.VerbrauchResults.Netzeinspeisung, simRes.ResultsVerbrauch.Netzeinspeisung);
      setSimRes(sim.VerbrauchResults.Solaredeckungsrate, simRes.ResultsVerbrauch.Solaredeckungsrate);
      setSimRes(sim.VerbrauchResults.Eigenverbrauchsanteil, simRes.ResultsVerbrauch.Eigenverbrauchsanteil);
      setSimRes(sim.VerbrauchResults.DirekterEigenverbrauch, simRes.ResultsVerbrauch.DirekterEigenverbrauch);
      setSimRes(sim.VerbrauchResults.EinspeiseAbregelung, simRes.ResultsVerbrauch.EinspeiseAbregelung);

      // OffGridResults
      setSimRes(sim.OffGridResults.ClusterEnergyGiven, simRes.ResultsOffGrid.ClusterEnergyGiven);
      setSimRes(sim.OffGridResults.ClusterEnergyTaken, simRes.ResultsOffGrid.ClusterEnergyTaken);
      setSimRes(sim.OffGridResults.Zusatzgeneratorenergie, simRes.ResultsOffGrid.Zusatzgeneratorenergie);
      setSimRes(sim.OffGridResults.Brennstoffverbrauch, simRes.ResultsOffGrid.Brennstoffverbrauch);
      // The source member is spelled Systemswirkungsgrad and the target Systemwirkungsgrad, so
      // this pair is matched by this line, not by name.
      setSimRes(sim.OffGridResults.Systemswirkungsgrad, simRes.ResultsOffGrid.Systemwirkungsgrad);
      setSimRes(sim.OffGridResults.Systemverluste, simRes.ResultsOffGrid.Systemverluste);
      setSimRes(sim.OffGridResults.PVGeneratorenergie_geregelt, simRes.ResultsOffGrid.PVGeneratorenergie_geregelt);
      setSimRes(sim.OffGridResults.PVGeneratorenergieAC, simRes.ResultsOffGrid.PVGeneratorenergieAC);
      setSimRes(sim.OffGridResults.WrStandBy, simRes.ResultsOffGrid.WrStandBy);
      setSimRes(sim.OffGridResults.SpezJahresErtrag, simRes.ResultsOffGrid.SpezJahresErtrag);


      // PVModuleresults
      simRes.ResultsPVModule.Clear();
      // Clearing first leaves exactly one entry per source module, in file order. Without a
      // PVModuleResult element the list stays empty.
      if (sim.PVModuleResult != null)
      {
        foreach (var item in sim.PVModuleResult)
        {
          simRes.ResultsPVModule.Add(new PVModuleResult());
          // Last() is the entry added on the line above, so each source item fills its own new
          // result.
          var peekResult = simRes.ResultsPVModule.Last();
          setSimRes(item.EinstrahlungGeneigt, peekResult.EinstrahlungGeneigt);
          setSimRes(item.EinstrahlungGeneigtOhneVerschattungUndReflexion, peekResult.EinstrahlungGeneigtOhneVerschattungUndReflexion);
          setSimRes(item.Modultemperatur, peekResult.Modultemperatur);
        }
      }

      //Inverter Results
      simRes.InverterResults.Clear();
      if (sim.InverterResult != null)
      {
        foreach (var item in sim.InverterResult)
        {
          simRes.InverterResults.Add(new InverterResult());
          var peekResult = simRes.InverterResults.Last();
          setSimRes(item.PVGeneratorenergieAC, peekResult.PVGeneratorenergieAC);
          setSimRes(item.WrStandBy, peekResult.WrStandBy);
          setSimRes(item.PR, peekResult.PR);
          setSimRes(item.SpezJahresErtrag, peekResult.SpezJahresErtrag);
          setSimRes(item.MeteoReflexion, peekResult.MeteoReflexion);
          setSimRes(item.MeteoGlobalAufModul, peekResult.MeteoGlobalAufModul);
          // DCPower is a single value rather than a yearly/monthly series, so it is converted
          // directly instead of going through setSimRes.
          peekResult.DCPower = item.DCPower.ToFloat();
        }
      }

      //Cluster
      simRes.ClusterResults.Clear();
      // Cluster results are restored only when the current global model is off-grid. Otherwise the
      // list stays empty even if the file holds cluster data, so the outcome depends on
      // ModelClass.Instance being set up before this call.
      if (ModelClass.Instance.SystemData.OffGrid && sim.ClusterResult != null)
      {

        foreach (var item in sim.ClusterResult)
        {
          simRes.ClusterResults.Add(new ClusterResult());
          var peekResult = simRes.ClusterResults.Last();
          setSimRes(item.SOC, peekResult.SOC);
          setSimRes(item.Zyklenbelastung, peekResult.Zyklenbelastung);
          setSimRes(item.LebensdauerBatterie, peekResult.LebensdauerBatterie);
          setSimRes(item.BatterieSchonbetrieb, peekResult.BatterieSchonbetrieb);
        }
      }

      //Battery Results
      if (sim.BatteryResult != null)
      {
        // When BatteryResult is absent, none of these targets are touched, so they keep whatever a
        // new SimulationResults starts with.
        setSimRes(sim.BatteryResult.BatteryDischarge, simRes.ResultsBattery.BatteryDischarge);
        setSimRes(sim.BatteryResult.BatteryGridCharge, simRes.ResultsBattery.BatteryGridCharge);
        setSimRes(sim.BatteryResult.BatteryPVCharge, simRes.ResultsBattery.BatteryPVCharge);
        setSimRes(sim.BatteryResult.Lebensdauer, simRes.ResultsBattery.Lebensdauer);
        setSimRes(sim.BatteryResult.Soc, simRes.ResultsBattery.Soc);
        setSimRes(sim.BatteryResult.Soc10, simRes.ResultsBattery.Soc10);
        setSimRes(sim.BatteryResult.Zyklenbelastung, simRes.ResultsBattery.Zyklenbelastung);
      }

      // Without PV field energy balances the method returns here. It then skips the Verschaltung
      // and Wr energy balances, AvailablePVEnergyWithoutShadow and the RememberResultGroups call
      // below.
      if (sim.EnergiebilanzResultsPVFeld == null)
      {
        return simRes;
      }
        simRes.EnergiebilanzResultsPVFields.Clear();
      foreach (var pv in sim.EnergiebilanzResultsPVFeld)
      {
        simRes.EnergiebilanzResultsPVFields.Add(new EnergiebilanzResultsPVFeld());
        var peekResult = simRes.EnergiebilanzResultsPVFields.Last();
        setSimRes(pv.EB_Meteo0_GlobalstrahlungHorizontal, peekResult.EB_Meteo0_GlobalstrahlungHorizontal);
        setSimRes(pv.EB_Meteo1_AbweichungVomStandardspektrum, peekResult.EB_Meteo1_AbweichungVomStandardspektrum);
        setSimRes(pv.EB_Meteo2_Aufständerung, peekResult.EB_Meteo2_Aufständerung);
        setSimRes(pv.EB_Meteo3_Verschattung, peekResult.EB_Meteo3_Verschattung);
        setSimRes(pv.EB_Meteo4_Reflexion, peekResult.EB_Meteo4_Reflexion);
        setSimRes(pv.EB_Meteo5_GlobalstrahlungAufModul, peekResult.EB_Meteo5_GlobalstrahlungAufModul);
      }

      simRes.EnergiebilanzResultsVerschaltungen.Clear();
      // Rebuilt with the same clear-add-fill pattern as the PV field list, one entry per
      // Verschaltung item in file order.
      foreach (var vb in sim.EnergiebilanzResultsVerschaltung)
      {
        simRes.EnergiebilanzResultsVerschaltungen.Add(new EnergiebilanzResultsVerschaltung());
        var peekResult = simRes.EnergiebilanzResultsVerschaltungen.Last();

        setSimRes(vb.EB_PV0_PVGlobalstrahlung, peekResult.EB_PV0_PVGlobalstrahlung);
        setSimRes(vb.EB_PV1_Verschmutzung, peekResult.EB_PV1_Verschmutzung);
        setSimRes(vb.EB_PV2_STCKonversion, peekResult.EB_PV2_STCKonversion);
        setSimRes(vb.EB_PV3_PVNennenergie, peekResult.EB_PV3_PVNennenergie);
        setSimRes(vb.EB_PV4_3D_Modulabschattung, peekResult.EB_PV4_3D_Modulabschattung);
        setSimRes(vb.EB_PV4_Teillast, peekResult.EB_PV4_Teillast);
        setSimRes(vb.EB_PV5_Temperatur, peekResult.EB_PV5_Temperatur);
        setSimRes(vb.EB_PV6_DiodenVerluste, peekResult.EB_PV6_DiodenVerluste);
        setSimRes(vb.EB_PV7_MismatchUser, peekResult.EB_PV7_MismatchUser);
        setSimRes(vb.EB_PV8_MismatchVerschaltung, peekResult.EB_PV8_MismatchVerschaltung);
        setSimRes(vb.EB_PV9_Stringverkabelung, peekResult.EB_PV9_Stringverkabelung);
        setSimRes(vb.EB_PV10_VerkabelungDC, peekResult.EB_PV10_VerkabelungDC);
        // The source member is spelled with oe and the target with ö, so the two are paired
        // explicitly here.
        setSimRes(vb.EB_PV11_MoeglichePVEnergie, peekResult.EB_PV11_MöglichePVEnergie);
        setSimRes(vb.EB_PV12_AbregelungU, peekResult.EB_PV12_AbregelungU);
        setSimRes(vb.EB_PV13_AbregelungI, peekResult.EB_PV13_AbregelungI);
        setSimRes(vb.EB_PV14_AbregelungPDC, peekResult.EB_PV14_AbregelungPDC);
        setSimRes(vb.EB_PV15_AbregelungPAC, peekResult.EB_PV15_AbregelungPAC);
        setSimRes(vb.EB_PV16_MPPAnpassung, peekResult.EB_PV16_MPPAnpassung);
        setSimRes(vb.EB_PV17_ErzeugtePVEnergie, peekResult.EB_PV17_ErzeugtePVEnergie);



      }

      simRes.EnergiebilanzResultsWrs.Clear();
      foreach (var wr in sim.EnergiebilanzResultsWr)
      {
        simRes.EnergiebilanzResultsWrs.Add(new EnergiebilanzResultsWr());
        var peekResult = simRes.EnergiebilanzResultsWrs.Last();

        setSimRes(wr.EB_WR0_EingangsEnergie, peekResult.EB_WR0_EingangsEnergie);
        setSimRes(wr.EB_WR1_AbweichungUzuUnenn, peekResult.EB_WR1_AbweichungUzuUnenn);
        setSimRes(wr.EB_WR2_DCAC, peekResult.EB_WR2_DCAC);
        setSimRes(wr.EB_WR3_Eigenverbrauch, peekResult.EB_WR3_Eigenverbrauch);
        setSimRes(wr.EB_WR3_ZusätzlicheAbregelung, peekResult.EB_WR3_ZusätzlicheAbregelung);
        setSimRes(wr.EB_WR4_VerkabelungAC, peekResult.EB_WR4_VerkabelungAC);
        setSimRes(wr.EB_WR5_EingespeisteEnergie, peekResult.EB_WR5_PVEnergieAC);
        // EB_WR5_EingespeisteEnergie from the file is written both to EB_WR5_PVEnergieAC and to
        // EB_WR6_EingespeisteEnergie, so those two targets end up holding equal values.
        setSimRes(wr.EB_WR5_EingespeisteEnergie, peekResult.EB_WR6_EingespeisteEnergie);
      
      }

      // A single scalar, converted with ToFloat like DCPower above.
      simRes.AvailablePVEnergyWithoutShadow = sim.AvailablePVEnergyWithoutShadow.ToFloat();

      // Reached only on the full path through the method. It passes the groups currently reported
      // by SimulationFrameworkController to ResultsToFileWriteController.
      QuareTix.PV.Main.Model.Simulation.ResultsToFileWriteController.RememberResultGroups(SimulationFrameworkController.GetResultGroups());

      return simRes;
    }


    /// <summary>
    /// Copies one result series into an existing target. The yearly value goes to YearlyValueSI,
    /// and element i of MonthlyValues goes to MonthlyValuesSI[i]. The length of the target array
    /// drives the loop, so for a 12-entry target the source must supply at least 12 monthly
    /// entries.
    /// </summary>
    private void setSimRes(ResultType resultType, SimulationResult simResult)
    {

      if (resultType != null)
      {
        simResult.YearlyValueSI = resultType.YearlyValue.ToDouble();
        for (int i = 0; i < simResult.MonthlyValuesSI.Length; i++)
        {
          simResult.MonthlyValuesSI[i] = (resultType.MonthlyValues[i].value).ToFloat();
        } 
      }
      else
      {
        // Zeroing means a series missing from the file reads as 0 for the year and for every
        // month.
        simResult.YearlyValueSI = 0;
        for (int i = 0; i < simResult.MonthlyValuesSI.Length; i++)
        {
          simResult.MonthlyValuesSI[i] = 0;
        }
      }
    }
  }
}
