/*
 * Registers, for a grid-connected PV simulation, which logged probes feed which result objects and
 * how each is aggregated, then derives ratios from the filled results. The constructor fills
 * resultGroups with SimulationManagerResult entries. Each entry pairs one or more target results
 * and their aggregation delegates with the loggings that supply them. Which groups exist depends
 * on the consumption, battery and cabling settings and, unless the interconnection exceeds the
 * inverter limit, on each module area, inverter and MPP tracker. CalculateDerivedResults reads the
 * aggregated results, so it is only meaningful once they hold values; it computes performance
 * ratio, specific yield and self-consumption figures.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using QuareTix.PV.Main.Inverter;

using WrObj = QuareTix.PV.Main.Inverter.WrObj;
using MPPTracker = QuareTix.PV.Main.Inverter.MPPTracker;
using PvSystem = QuareTix.PV.Main.Inverter.PvSystem;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.PvField;
using Probes = QuareTix.PV.Calculation.Simulation.SimDict;
using Res = QuareTix.PV.Main.Properties.Resources;

namespace QuareTix.PV.Main.Simulation
{
  /// <summary>
  /// Result manager for grid-connected systems. Each group it builds names the results to fill, the
  /// delegate that aggregates them (CalculateSum, CalculateAverage and others) and the probe
  /// loggings that feed them.
  /// </summary>
  public class OnGridResultsManager : SimulationFrameworkResultsManager
  {
    /// <summary>
    /// Builds the groups in a fixed sequence: consumption and grid, battery, meteo, per-area module
    /// data, per-inverter yields, then the energy balance totals followed by their per-area,
    /// per-tracker and per-inverter breakdowns. The per-element loops walk the same GetVerschaltung
    /// list with the same nesting each time. That shared order is what keeps the positional indexes
    /// into the Results lists in step with the probe paths built from the loop counters.
    /// </summary>
    public OnGridResultsManager()
    {
      // When MoreThanMaxWR is true, every block guarded by this flag is skipped. That removes the
      // per-area module results, the InverterResults entries and the per-tracker and per-inverter
      // balance groups, so only the plant-wide groups are registered.
      bool anykindOfPvModel = !VerschaltungsGetter.MoreThanMaxWR();
      this.Results = new SimulationResults();

      this.resultGroups = new List<SimulationManagerResult>();

      // Suffixes appended to each logging's label text; both start with two spaces. resultKWhIcon
      // also carries ADD_RESULT_ICON and is used for the irradiation and meteo balance labels,
      // while the energy flow labels use kWhIcon.
      string kWhIcon = "  " + ResultConverter.RESULT_KWH_ICON;
      string resultKWhIcon = "  " + ResultConverter.ADD_RESULT_ICON + ResultConverter.RESULT_KWH_ICON;
      SimulationManagerResult SimMgrResult;

      // Verbrauch
      if (ModelClass.Instance.SystemData.HasConsumption)
      {
        // Consumption is summed from the consumer's energy port. The feed-in curtailment group
        // further down has the same HasConsumption guard, and CalculateDerivedResults only reads
        // EinspeiseAbregelung under that same check.
        SimMgrResult = new SimulationManagerResult();
        SimMgrResult.DirectResultsList.Add(Results.ResultsVerbrauch.Verbrauch, new ResultsDelegate(CalculateSum));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.Verbraucher[0],
                                    Probes.port_E,
                                    Res.RS_Verbrauch + kWhIcon, 0));
        resultGroups.Add(SimMgrResult);
      }
      // Netzeinspeisung
      SimulationManagerResult SimMgrResult2 = new SimulationManagerResult();
      // Grid feed-in and grid import are registered in every configuration, each summed from its
      // own meter port on the grid element. CalculateDerivedResults subtracts them from the PV
      // energy and the consumption.
      SimMgrResult2.DirectResultsList.Add(Results.ResultsVerbrauch.Netzeinspeisung, new ResultsDelegate(CalculateSum));
      SimMgrResult2.Loggings.Add(new SimulationManagerLogging(
                                  Probes.Netz[0],
                                  Probes.port_ZaehlerEinspeisung,
                                  Res.RS_Netzeinspeisung + kWhIcon, 0));
      resultGroups.Add(SimMgrResult2);

      // Netzbezug
      SimulationManagerResult SimMgrResult3 = new SimulationManagerResult();
      SimMgrResult3.DirectResultsList.Add(Results.ResultsVerbrauch.Netzbezug, new ResultsDelegate(CalculateSum));
      SimMgrResult3.Loggings.Add(new SimulationManagerLogging(
                                  Probes.Netz[0],
                                  Probes.port_ZaehlerNetzBezug,
                                  Res.RS_Netzbezug + kWhIcon, 0));
      resultGroups.Add(SimMgrResult3);

      // Abregelung durch Einspeiseregelung
      if (ModelClass.Instance.SystemData.HasConsumption)
      {
        SimulationManagerResult SimMgrResult5 = new SimulationManagerResult();
        SimMgrResult5.DirectResultsList.Add(Results.ResultsVerbrauch.EinspeiseAbregelung, new ResultsDelegate(CalculateSum));
        SimMgrResult5.Loggings.Add(new SimulationManagerLogging(
                                      Probes.EinspeiseAbregler[0],
                                      Probes.port_EinspeiseAbregelung,
                                      Res.RS_EinspeiseAbregelung + kWhIcon, 0));
        resultGroups.Add(SimMgrResult5);
        
      }

      // Batteriesystemergebnisse
      if (ModelClass.Instance.SystemData.HasBatterySytem)
      {
        // Battery groups: PV charge, grid charge and discharge to load are summed from the battery
        // control element's ports. BatteryPVCharge is used again in the direct self-consumption
        // formula, which CalculateDerivedResults evaluates only when a battery is present,
        // matching this guard.
        SimMgrResult = new SimulationManagerResult();
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.BatteryPVCharge, new ResultsDelegate(CalculateSum));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.Batteriesystemsteuerung[0],
                                    Probes.port_E_PVInBatterie,
                                    Res.RS_Batterieladung + " " + Res.RS_PVAnlage + kWhIcon, 0));
        resultGroups.Add(SimMgrResult);

        SimMgrResult = new SimulationManagerResult();
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.BatteryGridCharge, new ResultsDelegate(CalculateSum));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.Batteriesystemsteuerung[0],
                                    Probes.port_E_NetzZuBatterie,
                                    Res.RS_Batterieladung + " " + Res.RS_Netz + kWhIcon, 0));
        resultGroups.Add(SimMgrResult);

        SimMgrResult = new SimulationManagerResult();
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.BatteryDischarge, new ResultsDelegate(CalculateSum));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.Batteriesystemsteuerung[0],
                                    Probes.port_E_BatterieZuLast,
                                    Res.RS_Batterieenergie_zur_Verbrauchsdeckung + kWhIcon, 0));
        resultGroups.Add(SimMgrResult);

        SimMgrResult = new SimulationManagerResult();
        // State of charge and its C10 variant come from the battery element and are averaged over
        // the run instead of summed.
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.Soc, new ResultsDelegate(CalculateAverage));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.BleiBatterie[0],
                                    Probes.port_SOC,
                                    Res.RS_Ladezustand + " %", 5));
        resultGroups.Add(SimMgrResult);
        
        SimMgrResult = new SimulationManagerResult();
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.Soc10, new ResultsDelegate(CalculateAverage));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.BleiBatterie[0],
                                    Probes.sv_Batterie_SOC_C10,
                                    Res.RS_Ladezustand_C10 + " %", 5));
        resultGroups.Add(SimMgrResult);

        SimMgrResult = new SimulationManagerResult();
        // One logging feeds two results here. The cycle load port is aggregated once by
        // CalculateZyklenbelastung and once by CalculateBatterieLebensdauer, so both values come
        // from the same logged series.
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.Zyklenbelastung, new ResultsDelegate(CalculateZyklenbelastung));
        SimMgrResult.DirectResultsList.Add(Results.ResultsBattery.Lebensdauer, new ResultsDelegate(CalculateBatterieLebensdauer));
        SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                    Probes.BleiBatterie[0],
                                    Probes.port_Zyklenbelastung,
                                    Res.RS_Zyklenbelastung + " %", 5));
        resultGroups.Add(SimMgrResult);
      }

      // Globalstrahlung Horizontal
      SimMgrResult = new SimulationManagerResult();
      SimMgrResult.DirectResultsList.Add(Results.ResultsMeteo.EinstrahlungHor, new ResultsDelegate(CalculateSum));
      SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                  Probes.MeteoName[0],
                                  Probes.port_strahlungsEnergieBruttoOut,
                                  Res.RS_EinstrahlungHor + resultKWhIcon, 0));
      resultGroups.Add(SimMgrResult);

      // Außentemperatur
      SimMgrResult = new SimulationManagerResult();
      // Ambient temperature is read from the PV generator's temperature input port and averaged.
      SimMgrResult.DirectResultsList.Add(Results.ResultsMeteo.Aussentemperatur, new ResultsDelegate(CalculateAverage));
      SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                  Probes.PVGenerator[0],
                                  Probes.port_InTumgebung,
                                  Res.RS_Außentemperatur + " " + ResultConverter.UNIT_TEMPERATUR, 2));
      resultGroups.Add(SimMgrResult);

      if (anykindOfPvModel)
      {
        // One PVModuleResult is appended per module area, so ResultsPVModule[i] corresponds to
        // Modulfelder[i]; Last() fetches the entry just added. Each area then gets three groups:
        // module temperature, tilted irradiation without shading and reflection, and tilted
        // irradiation read from the reflection element.
        for (int i = 0; i < ModelClass.Instance.PVModule.Modulfelder.Count; i++)
        {
          this.Results.ResultsPVModule.Add(new PVModuleResult());
          PVModuleResult pvModuleResults = this.Results.ResultsPVModule.Last();
          SimMgrResult = new SimulationManagerResult();
          SimMgrResult.DirectResultsList.Add(pvModuleResults.Modultemperatur, new ResultsDelegate(CalculateAverage));
          var modelModule = ModelClass.Instance.PVModule.Modulfelder[i].Modul;
          var modelCalc = new Calculation.PVModuleCalculator(modelModule);
          // The module model decides which probe path carries the module temperature. When
          // IsPVSOLModel returns false the 2D reference path is used, otherwise the standard one.
          // Both are built as prefix + area index + port_Tmod; for i = 2 the path is
          // Probes.RefPVModul[0] + "2" + Probes.port_Tmod.
          bool isPVSOLModel = SimulationFrameworkPlantBuilder.IsPVSOLModel(modelModule.StandardPartLoadOperation.Value, modelCalc.Is2DModelPossible(modelModule.CellCount.Value));

          if (!isPVSOLModel)
            SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                        Probes.PVGenerator[0],
                                        Probes.RefPVModul2D[0] + i.ToString() + Probes.port_Tmod,
                                        Res.RS_Modultemperatur + " " + ResultConverter.UNIT_TEMPERATUR, 2));
          else
            SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                        Probes.PVGenerator[0],
                                        Probes.RefPVModul[0] + i.ToString() + Probes.port_Tmod,
                                        Res.RS_Modultemperatur + " " + ResultConverter.UNIT_TEMPERATUR, 2));

          this.resultGroups.Add(SimMgrResult);

          // Globalstrahlung auf die Modulebene - ohne Verschattung und ohne Reflexionsverlust
          SimMgrResult = new SimulationManagerResult();
          SimMgrResult.DirectResultsList.Add(pvModuleResults.EinstrahlungGeneigtOhneVerschattungUndReflexion, new ResultsDelegate(CalculateSum));
          // The element name gets the area index appended through string concatenation
          // (Probes.EGeneigt[0] + i), which gives the same text as the i.ToString() used above.
          SimulationManagerLogging SimMgrLogging = new SimulationManagerLogging(
                                                      Probes.EGeneigt[0] + i,
                                                      Probes.port_strahlungsEnergieBruttoOut,
                                                      ModelClass.Instance.PVModule.Modulfelder[i].ModulflaechenName + "   " + Res.RS_EinstrahlungGeneigt + resultKWhIcon, 0);
          SimMgrResult.Loggings.Add(SimMgrLogging);
          this.resultGroups.Add(SimMgrResult);

          SimMgrResult = new SimulationManagerResult();
          SimMgrResult.DirectResultsList.Add(pvModuleResults.EinstrahlungGeneigt, new ResultsDelegate(CalculateSum));
          SimulationManagerLogging SimMgrLogging3 = new SimulationManagerLogging(Probes.Reflektion[0] + i,
                                                                                 Probes.port_strahlungsEnergieBruttoOut,
                                                                                 ModelClass.Instance.PVModule.Modulfelder[i].ModulflaechenName + "   " + Res.RS_EinstrahlungGeneigt + resultKWhIcon, 0);
          // This logging has the same label text as the unshaded irradiation logging above and is
          // flagged out of the CSV export.
          SimMgrLogging3.ExportInCsv = false;
          SimMgrResult.Loggings.Add(SimMgrLogging3);
          this.resultGroups.Add(SimMgrResult);
        }
      }

      // Initialisierung der Bilanzergebnisdaten
      Results.InverterResults.Clear();

      #region ErgebnisBilanzen Erzeugung

      ModuleAreaList enMF1 = ModelClass.Instance.PVModule.Modulfelder;

      // Fetched once and reused by all three per-inverter loops in this constructor, so their
      // visiting order is identical.
      List<PvSystem> systemList = VerschaltungsGetter.GetVerschaltung();

      if (anykindOfPvModel)
      {
        int iPvSystem = 0;
        foreach (PvSystem pvSystem in systemList)
        {
          int iWr = 0;
          foreach (WrObj wr in pvSystem)
          {
            // ValidationWr is built from the inverter and the module areas whose IDs it is
            // connected to. Its GeneratorleistungWr is the DC power of a single inverter, used
            // next.
            ValidationWr w = new ValidationWr(wr, enMF1.AreaList(wr.ConnectedModulAreaIDs));
            // Path key of this inverter within the balance zone names. For example, system 1,
            // inverter 0 gives "1" + separator + "0". The per-tracker path further down extends
            // this with a third index.
            string sWRPath = iPvSystem + Probes.PV_Interconnections_Separator + iWr;

            // The new entry's DCPower is the single inverter's generator power multiplied by
            // Haeufigkeit, e.g. 5 × 3 = 15. CalculateDerivedResults multiplies it by 1000 before
            // computing the specific yield.
            this.Results.InverterResults.Add(new InverterResult());
            InverterResult inv = this.Results.InverterResults.Last();
            // DC Anschlussleistung
            inv.DCPower = w.GeneratorleistungWr * wr.Haeufigkeit;

            // Energiebilanzergebnisse WR:
            // Energieabgabe:
            SimMgrResult = new SimulationManagerResult();
            // The AC generator energy and the specific yield are both filled from the same feed-in
            // variable, summing only positive values. SpezJahresErtrag is then overwritten in
            // CalculateDerivedResults with the value computed from PVGeneratorenergieAC and
            // DCPower.
            SimMgrResult.DirectResultsList.Add(inv.PVGeneratorenergieAC, new ResultsDelegate(CalculateSumOfPositiveValues));
            SimMgrResult.DirectResultsList.Add(inv.SpezJahresErtrag, new ResultsDelegate(CalculateSumOfPositiveValues));

            SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneWR[0] + sWRPath + Probes.sv_part_WR5_EingespeisteEnergie,
                                        2) { ExportInCsv = false });
            resultGroups.Add(SimMgrResult);

            // WR Stand-by-Verlust:
            SimMgrResult = new SimulationManagerResult();
            // Stand-by loss comes from the inverter's self-consumption loss variable, summing only
            // negative values. It is one of the inputs to the performance ratio.
            SimMgrResult.DirectResultsList.Add(inv.WrStandBy, new ResultsDelegate(CalculateSumOfNegativeValues));

            SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneWR[0] + sWRPath + Probes.sv_part_WR3_VerlustEigenverbrauch,
                                        2) { ExportInCsv = false });
            resultGroups.Add(SimMgrResult);

            SimMgrResult = new SimulationManagerResult();

            // Reflection and irradiation on the module are two separate groups for this inverter,
            // both using CalculateWithFlaechen. Their loggings are added in the tracker loop
            // below, one per meteo zone.
            SimMgrResult.DirectResultsList.Add(inv.MeteoReflexion, new ResultsDelegate(CalculateWithFlaechen));

            // nomineller Wert taucht auf bei Eingangsgröße Einsgangsenergie
            SimulationManagerResult SimMgrResult7 = new SimulationManagerResult();

            SimMgrResult7.DirectResultsList.Add(inv.MeteoGlobalAufModul, new ResultsDelegate(CalculateWithFlaechen));

            // Verfolgung der Einträge im Energiebilanz-Meteo-Protokoll
            List<int> meteoIDs = new List<int>();

            // Each meteo zone is logged once per inverter even if several of its trackers share
            // it. Trackers with MeteoID 0, 0 and 1 give two loggings per group, for zones 0 and 1.
            // Free trackers add nothing.
            foreach (MPPTracker mpp in wr.MppListe)
            {
              if (!mpp.IsFree && !meteoIDs.Contains(mpp.MeteoID))
              {
                SimMgrResult.Loggings.Add(new SimulationManagerLogging(
                                            Probes.EnergieBilanz[0],
                                            Probes.EnergieBilanzZoneMeteo[0] + mpp.MeteoID + Probes.sv_part_Meteo4_Reflexion,
                                            2) { ExportInCsv = false });

                SimMgrResult7.Loggings.Add(new SimulationManagerLogging(
                                             Probes.EnergieBilanz[0],
                                             Probes.EnergieBilanzZoneMeteo[0] + mpp.MeteoID + Probes.sv_part_Meteo5_GlobalstrahlungAufModul,
                                             2) { ExportInCsv = false });

                meteoIDs.Add(mpp.MeteoID);
              }
            }
            // Both groups are added after the tracker loop so they carry all of this inverter's
            // meteo loggings. They are added even when every tracker was free and they hold no
            // loggings.
            resultGroups.Add(SimMgrResult);

            resultGroups.Add(SimMgrResult7);

            iWr++;
          }
          iPvSystem++;
        }
      }

      // Runs after InverterResults has been filled and before EnergiebilanzResultsPVFields,
      // EnergiebilanzResultsVerschaltungen and EnergiebilanzResultsWrs are indexed below.
      Results.InitializeEnergieBilanzresultTypes();

      // Index 0 of the PV field balance list is the plant total, fed from the plain sv_Meteo
      // variables. Per-area entries follow from index 1 and use zone-prefixed variable names.
      EnergiebilanzResultsPVFeld eb_feld_gesamt = this.Results.EnergiebilanzResultsPVFields[0];
      // Meteo-Bilanz:
      resultGroups.Add(GetSimulationManagerResult(eb_feld_gesamt.EB_Meteo0_GlobalstrahlungHorizontal, new ResultsDelegate(CalculateSum),
                                                  Probes.EnergieBilanz[0], Probes.sv_Meteo0_GlobalstrahlungHorizontal,
                                                  Res.RS_EB_Meteo0_GlobalstrahlungHorizontal + resultKWhIcon));
      // Abhängigkeit vom Einstrahlungsspektrum
      SimulationManagerResult SimMgrResult8 = new SimulationManagerResult();
      // The remaining meteo totals are built by hand with the same shape that
      // GetSimulationManagerResult produces: one summed result and one EnergieBilanz logging with
      // 2 as the last argument.
      SimMgrResult8.DirectResultsList.Add(eb_feld_gesamt.EB_Meteo1_AbweichungVomStandardspektrum, new ResultsDelegate(CalculateSum));
      SimMgrResult8.Loggings.Add(new SimulationManagerLogging(
                                  Probes.EnergieBilanz[0],
                                  Probes.sv_Meteo1_AbweichungVomStandardspektrum, Res.RS_EB_Meteo1_AbweichungVomStandardspektrum + resultKWhIcon,
                                  2));
      resultGroups.Add(SimMgrResult8);
      // Aufständnerung
      SimulationManagerResult SimMgrResult9 = new SimulationManagerResult();
      SimMgrResult9.DirectResultsList.Add(eb_feld_gesamt.EB_Meteo2_Aufständerung, new ResultsDelegate(CalculateSum));
      SimMgrResult9.Loggings.Add(new SimulationManagerLogging(
                                  Probes.EnergieBilanz[0],
                                  Probes.sv_Meteo2_Aufständerung, Res.RS_EB_Meteo2_Aufständerung + resultKWhIcon,
                                  2));
      resultGroups.Add(SimMgrResult9);
      // Verschattung
      SimulationManagerResult SimMgrResult10 = new SimulationManagerResult();
      SimMgrResult10.DirectResultsList.Add(eb_feld_gesamt.EB_Meteo3_Verschattung, new ResultsDelegate(CalculateSum));
      SimMgrResult10.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.sv_Meteo3_Verschattung, Res.RS_EB_Meteo3_Verschattung + resultKWhIcon,
                                    2));
      resultGroups.Add(SimMgrResult10);

      //Reflexion
      SimulationManagerResult SimMgrResult2e12 = new SimulationManagerResult();
      SimMgrResult2e12.DirectResultsList.Add(eb_feld_gesamt.EB_Meteo4_Reflexion, new ResultsDelegate(CalculateSum));
      SimMgrResult2e12.Loggings.Add(new SimulationManagerLogging(
                                      Probes.EnergieBilanz[0],
                                      Probes.sv_Meteo4_Reflexion, Res.RS_EB_Meteo4_Reflexion + resultKWhIcon,
                                      2));

      resultGroups.Add(SimMgrResult2e12);

      // Meteostation Ergebnis  //GlobalStrahlungAufModul
      SimulationManagerResult SimMgrResult2e13 = new SimulationManagerResult();
      SimMgrResult2e13.DirectResultsList.Add(eb_feld_gesamt.EB_Meteo5_GlobalstrahlungAufModul, new ResultsDelegate(CalculateSum));
      SimMgrResult2e13.Loggings.Add(new SimulationManagerLogging(
                                      Probes.EnergieBilanz[0],
                                      Probes.sv_Meteo5_GlobalstrahlungAufModul, Res.RS_EB_Meteo5_GlobalstrahlungAufModul + resultKWhIcon,
                                      2));
      resultGroups.Add(SimMgrResult2e13);

      if (anykindOfPvModel)
      {
        // Entry iMeteo + 1 pairs with zone iMeteo because index 0 holds the total. For example,
        // the third area (iMeteo = 2) fills EnergiebilanzResultsPVFields[3] from the zone prefix +
        // 2 + the part suffix. Here the zone number is the area index, while the inverter loop
        // above used each tracker's MeteoID.
        for (int iMeteo = 0; iMeteo < ModelClass.Instance.PVModule.Modulfelder.Count; iMeteo++)
        {
          ModuleArea pvArea = ModelClass.Instance.PVModule.Modulfelder[iMeteo];

          EnergiebilanzResultsPVFeld eb_feld = this.Results.EnergiebilanzResultsPVFields[iMeteo + 1];
          // Meteo-Bilanz:
          SimulationManagerResult SimMgrResult12 = new SimulationManagerResult();
          SimMgrResult12.DirectResultsList.Add(eb_feld.EB_Meteo0_GlobalstrahlungHorizontal, new ResultsDelegate(CalculateSum));
          SimMgrResult12.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneMeteo[0] + iMeteo + Probes.sv_part_Meteo0_GlobalstrahlungHorizontal,
                                        pvArea.ModulflaechenName + "  " + Res.RS_EB_Meteo0_GlobalstrahlungHorizontal + resultKWhIcon, 2));
          resultGroups.Add(SimMgrResult12);

          SimulationManagerResult SimMgrResult13 = new SimulationManagerResult();
          SimMgrResult13.DirectResultsList.Add(eb_feld.EB_Meteo1_AbweichungVomStandardspektrum, new ResultsDelegate(CalculateSum));
          SimMgrResult13.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneMeteo[0] + iMeteo + Probes.sv_part_Meteo1_AbweichungVomStandardspektrum,
                                        pvArea.ModulflaechenName + "  " + Res.RS_Verluste_durch + " " + Res.RS_EB_Meteo1_AbweichungVomStandardspektrum + resultKWhIcon,
                                        2));
          resultGroups.Add(SimMgrResult13);

          SimulationManagerResult SimMgrResult14 = new SimulationManagerResult();
          SimMgrResult14.DirectResultsList.Add(eb_feld.EB_Meteo2_Aufständerung, new ResultsDelegate(CalculateSum));
          SimMgrResult14.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneMeteo[0] + iMeteo + Probes.sv_part_Meteo2_Aufständerung,
                                        pvArea.ModulflaechenName + "  " + Res.RS_Gewinne_durch + " " + Res.RS_EB_Meteo2_Aufständerung + resultKWhIcon,
                                        2));
          resultGroups.Add(SimMgrResult14);

          SimulationManagerResult SimMgrResult15 = new SimulationManagerResult();
          SimMgrResult15.DirectResultsList.Add(eb_feld.EB_Meteo3_Verschattung, new ResultsDelegate(CalculateSum));
          SimMgrResult15.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneMeteo[0] + iMeteo + Probes.sv_part_Meteo3_Verschattung,
                                        pvArea.ModulflaechenName + "  " + Res.RS_Verluste_durch + " " + Res.RS_EB_Meteo3_Verschattung + resultKWhIcon,
                                        2));
          resultGroups.Add(SimMgrResult15);

          SimulationManagerResult SimMgrResult16 = new SimulationManagerResult();
          SimMgrResult16.DirectResultsList.Add(eb_feld.EB_Meteo4_Reflexion, new ResultsDelegate(CalculateSum));
          SimMgrResult16.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneMeteo[0] + iMeteo + Probes.sv_part_Meteo4_Reflexion, pvArea.ModulflaechenName + "   " + Res.RS_EB_Meteo4_Reflexion + resultKWhIcon,
                                        2));
          resultGroups.Add(SimMgrResult16);

          SimulationManagerResult SimMgrResult17 = new SimulationManagerResult();
          SimMgrResult17.DirectResultsList.Add(eb_feld.EB_Meteo5_GlobalstrahlungAufModul, new ResultsDelegate(CalculateSum));
          SimMgrResult17.Loggings.Add(new SimulationManagerLogging(
                                        Probes.EnergieBilanz[0],
                                        Probes.EnergieBilanzZoneMeteo[0] + iMeteo + Probes.sv_part_Meteo5_GlobalstrahlungAufModul, pvArea.ModulflaechenName + "   " + Res.RS_EB_Meteo5_GlobalstrahlungAufModul + resultKWhIcon,
                                        2));
          resultGroups.Add(SimMgrResult17);
        }
      }

      // PV-Bilanz
      EnergiebilanzResultsVerschaltung eb_pv0 = this.Results.EnergiebilanzResultsVerschaltungen[0];
      // PV balance totals live in EnergiebilanzResultsVerschaltungen[0]. The chain runs from
      // global irradiation through soiling, STC conversion and nominal energy, then the individual
      // losses and curtailments, to generated PV energy.
      SimulationManagerResult simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV0_PVGlobalstrahlung, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV0_Globalstrahlung,
                            Res.RS_EB_PV0_PVGlobalstrahlung + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // Modul Verschmutzung
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV1_Verschmutzung, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV1_Verschmutzung,
                            Res.RS_EB_PV1_Verschmutzung + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // STC-Konversion
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV2_STCKonversion, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV2_STCKonversion,
                            Res.RS_EB_PV2_STCKonversion + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // PV-Nennenergie
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV3_PVNennenergie, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV3_NennEnergie,
                            Res.RS_EB_PV3_PVNennenergie + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // PV Teillastverhalten
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV4_Teillast, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV4_TeillastVerlust,
                            Res.RS_EB_PV4_Teillast + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // Modulverschattungsverlust
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV4_3D_Modulabschattung, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV4_3D_Modulverschattungsverlust,
                            Res.RS_EB_PV4_3D_Modulabschattung + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // PV Temperatur-Verlust
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV5_Temperatur, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV5_TemperaturVerlust,
                            Res.RS_EB_PV5_Temperatur + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // Dioden
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV6_DiodenVerluste, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV6_DiodenVerlust,
                            Res.RS_EB_PV6_DiodenVerluste + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // PV-Bilanz Modul - Mismatch
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV7_MismatchUser, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV7_MismatchUserVerlust,
                            Res.RS_EB_PV7_MismatchUser + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // Verzweigungsverlust
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV8_MismatchVerschaltung, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV8_MismatchVerschaltungVerlust,
                            Res.RS_EB_PV8_MismatchVerschaltung + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // When IsGesamtverlust is set, the separate string and DC cabling groups are left out, both
      // here and per tracker. The AC cabling group of the inverter balance then switches to the
      // total-cabling label while keeping the same probe.
      if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
      {
        // Stringverkabelung
        simmgr = new SimulationManagerResult();
        simmgr.DirectResultsList.Add(eb_pv0.EB_PV9_Stringverkabelung, new ResultsDelegate(CalculateSum));
        simmgr.Loggings.Add(new SimulationManagerLogging(
                              Probes.EnergieBilanz[0],
                              Probes.sv_PV9_StringVerkabelungVerlust,
                              Res.RS_EB_PV9_Stringverkabelung + kWhIcon,
                              2));
        resultGroups.Add(simmgr);

        // Verkabelungsverlust  DC
        simmgr = new SimulationManagerResult();
        simmgr.DirectResultsList.Add(eb_pv0.EB_PV10_VerkabelungDC, new ResultsDelegate(CalculateSum));
        simmgr.Loggings.Add(new SimulationManagerLogging(
                              Probes.EnergieBilanz[0],
                              Probes.sv_PV10_VerlustDCVerkabelung,
                              Res.RS_EB_PV10_VerkabelungDC + kWhIcon,
                              2));
        resultGroups.Add(simmgr);
      }

      // Mögliche PV-Energie
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV11_MöglichePVEnergie, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV11_MoeglicheEnergie,
                            Res.RS_EB_PV11_MöglichePVEnergie + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // Abregelung
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV12_AbregelungU, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV12_AbregelungTrackingbereichVerlust,
                            Res.RS_EB_PV12_AbregelungU + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV13_AbregelungI, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV13_AbregelungDCStromVerlust,
                            Res.RS_EB_PV13_AbregelungI + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV14_AbregelungPDC, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV14_AbregelungDCLeistungVerlust,
                            Res.RS_EB_PV14_AbregelungPDC + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV15_AbregelungPAC, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV15_AbregelungACLeistungVerlust,
                            Res.RS_EB_PV15_AbregelungPAC + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV16_MPPAnpassung, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV16_VerlustMPPAnpassung,
                            Res.RS_EB_PV16_MPPAnpassung + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      // Erzeugte PV-Energie
      simmgr = new SimulationManagerResult();
      simmgr.DirectResultsList.Add(eb_pv0.EB_PV17_ErzeugtePVEnergie, new ResultsDelegate(CalculateSum));
      simmgr.Loggings.Add(new SimulationManagerLogging(
                            Probes.EnergieBilanz[0],
                            Probes.sv_PV17_ErzeugteEnergie,
                            Res.RS_EB_PV17_ErzeugtePVEnergie + kWhIcon,
                            2));
      resultGroups.Add(simmgr);

      if (anykindOfPvModel)
      {
        int iPvSystem = 0;
        // Two counters are used. iMpp is the tracker's position within its inverter and advances
        // for free trackers too, so probe paths keep the tracker's position. iMPP counts only used
        // trackers across all systems and selects the balance entry. An inverter with trackers
        // used, free, used gives paths ending in 0 and 2 and fills entries 1 and 2.
        int iMPP = 0;
        foreach (PvSystem pvSystem in systemList)
        {
          int iWr = 0;
          foreach (WrObj wr in pvSystem)
          {
            int iMpp = 0;
            foreach (MPPTracker mpp in wr.MppListe)
            {
              if (!mpp.IsFree)
              {
                // Tracker path: system, inverter and tracker index joined by the separator. For
                // example, "0" + sep + "1" + sep + "2" is the third tracker of the second inverter
                // in the first system.
                string path = iPvSystem + Probes.PV_Interconnections_Separator + iWr + Probes.PV_Interconnections_Separator + iMpp;
                // Offset by one because entry 0 is the plant total registered above.
                EnergiebilanzResultsVerschaltung eb_pv = this.Results.EnergiebilanzResultsVerschaltungen[iMPP + 1];

                StringBuilder strB = new StringBuilder();
                // Label prefix: the inverter name, the tracker number counted from 1 (iMpp + 1),
                // the connection text, then the names of every module area connected to the PV
                // system (not only this tracker's), followed by "): ".
                strB.Append(wr.Inverter.Name + Res.RS_MPPTracker + (iMpp + 1) + Res.RS_An_imSinneVon_VerbundenMit);

                foreach (Guid Id in pvSystem.ConnectedModulAreaIDs)
                {
                  strB.Append(ModelClass.Instance.PVModule.GetModulfeld(Id).ModulflaechenName + ", ");
                }
                // Removes the last two characters, the trailing ", ". With no connected areas this
                // cuts into the inverter and tracker text, and with fewer than two characters in
                // total it throws.
                strB.Remove(strB.Length - 2, 2);
                strB.Append("): ");

                SimulationManagerResult smR = new SimulationManagerResult();
                smR.DirectResultsList.Add(eb_pv.EB_PV0_PVGlobalstrahlung, new ResultsDelegate(CalculateSum));
                // Each per-tracker probe name is the PV zone prefix, the tracker path and the
                // item's part suffix. The label concatenates strB, which contributes its current
                // text.
                smR.Loggings.Add(new SimulationManagerLogging(
                                   Probes.EnergieBilanz[0],
                                   Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV0_Globalstrahlung,
                                   strB + Res.RS_EB_PV0_PVGlobalstrahlung + kWhIcon,
                                   2));
                resultGroups.Add(smR);

                SimulationManagerResult smR2 = new SimulationManagerResult();
                smR2.DirectResultsList.Add(eb_pv.EB_PV1_Verschmutzung, new ResultsDelegate(CalculateSum));
                smR2.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV1_Verschmutzung,
                                    strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV1_Verschmutzung + kWhIcon,
                                    2));
                resultGroups.Add(smR2);

                SimulationManagerResult smR3 = new SimulationManagerResult();
                smR3.DirectResultsList.Add(eb_pv.EB_PV2_STCKonversion, new ResultsDelegate(CalculateSum));
                smR3.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV2_STCKonversion,
                                    strB + Res.RS_Verluste_durch + Res.RS_EB_PV2_STCKonversion + kWhIcon,
                                    2));
                resultGroups.Add(smR3);

                SimulationManagerResult smR4 = new SimulationManagerResult();
                smR4.DirectResultsList.Add(eb_pv.EB_PV3_PVNennenergie, new ResultsDelegate(CalculateSum));
                smR4.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV3_NennEnergie,
                                    strB + Res.RS_EB_PV3_PVNennenergie + kWhIcon,
                                    2));
                resultGroups.Add(smR4);

                SimulationManagerResult smR5 = new SimulationManagerResult();
                smR5.DirectResultsList.Add(eb_pv.EB_PV4_3D_Modulabschattung, new ResultsDelegate(CalculateSum));
                smR5.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV4_3D_Modulverschattungsverlust,
                                    strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV4_3D_Modulabschattung + kWhIcon,
                                    2));
                resultGroups.Add(smR5);

                SimulationManagerResult smR6 = new SimulationManagerResult();
                smR6.DirectResultsList.Add(eb_pv.EB_PV4_Teillast, new ResultsDelegate(CalculateSum));
                smR6.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV4_TeillastVerlust,
                                    strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV4_Teillast + kWhIcon,
                                    2));
                resultGroups.Add(smR6);

                SimulationManagerResult smR7 = new SimulationManagerResult();
                smR7.DirectResultsList.Add(eb_pv.EB_PV5_Temperatur, new ResultsDelegate(CalculateSum));
                smR7.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV5_TemperaturVerlust,
                                    strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV5_Temperatur + kWhIcon,
                                    2));
                resultGroups.Add(smR7);

                SimulationManagerResult smR8 = new SimulationManagerResult();
                smR8.DirectResultsList.Add(eb_pv.EB_PV6_DiodenVerluste, new ResultsDelegate(CalculateSum));
                smR8.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV6_DiodenVerlust,
                                    strB + Res.RS_EB_PV6_DiodenVerluste + kWhIcon,
                                    2));
                resultGroups.Add(smR8);

                SimulationManagerResult smR9 = new SimulationManagerResult();
                smR9.DirectResultsList.Add(eb_pv.EB_PV7_MismatchUser, new ResultsDelegate(CalculateSum));
                smR9.Loggings.Add(new SimulationManagerLogging(
                                    Probes.EnergieBilanz[0],
                                    Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV7_MismatchUserVerlust,
                                    strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV7_MismatchUser + kWhIcon,
                                    2));
                resultGroups.Add(smR9);

                SimulationManagerResult smR10 = new SimulationManagerResult();
                smR10.DirectResultsList.Add(eb_pv.EB_PV8_MismatchVerschaltung, new ResultsDelegate(CalculateSum));
                smR10.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV8_MismatchVerschaltungVerlust,
                                     strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV8_MismatchVerschaltung + kWhIcon,
                                     2));
                resultGroups.Add(smR10);

                if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
                {
                  SimulationManagerResult smR11 = new SimulationManagerResult();
                  smR11.DirectResultsList.Add(eb_pv.EB_PV9_Stringverkabelung, new ResultsDelegate(CalculateSum));
                  smR11.Loggings.Add(new SimulationManagerLogging(
                                       Probes.EnergieBilanz[0],
                                       Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV9_StringVerkabelungVerlust,
                                       strB + Res.RS_Verluste + " " + Res.RS_EB_PV9_Stringverkabelung + kWhIcon,
                                       2));
                  resultGroups.Add(smR11);

                  SimulationManagerResult smR12 = new SimulationManagerResult();
                  smR12.DirectResultsList.Add(eb_pv.EB_PV10_VerkabelungDC, new ResultsDelegate(CalculateSum));
                  smR12.Loggings.Add(new SimulationManagerLogging(
                                       Probes.EnergieBilanz[0],
                                       Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV10_VerlustDCVerkabelung,
                                       strB + Res.RS_Verluste + " " + Res.RS_EB_PV10_VerkabelungDC + kWhIcon,
                                       2));
                  resultGroups.Add(smR12);
                }

                SimulationManagerResult smR13 = new SimulationManagerResult();
                smR13.DirectResultsList.Add(eb_pv.EB_PV11_MöglichePVEnergie, new ResultsDelegate(CalculateSum));
                smR13.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV11_MoeglicheEnergie,
                                     strB + Res.RS_EB_PV11_MöglichePVEnergie + kWhIcon,
                                     2));
                resultGroups.Add(smR13);

                SimulationManagerResult smR14 = new SimulationManagerResult();
                smR14.DirectResultsList.Add(eb_pv.EB_PV12_AbregelungU, new ResultsDelegate(CalculateSum));
                smR14.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV12_AbregelungTrackingbereichVerlust,
                                     strB + Res.RS_EB_PV12_AbregelungU + kWhIcon,
                                     2));
                resultGroups.Add(smR14);

                SimulationManagerResult smR15 = new SimulationManagerResult();
                smR15.DirectResultsList.Add(eb_pv.EB_PV13_AbregelungI, new ResultsDelegate(CalculateSum));
                smR15.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV13_AbregelungDCStromVerlust,
                                     strB + Res.RS_EB_PV13_AbregelungI + kWhIcon,
                                     2));
                resultGroups.Add(smR15);

                SimulationManagerResult smR16 = new SimulationManagerResult();
                smR16.DirectResultsList.Add(eb_pv.EB_PV14_AbregelungPDC, new ResultsDelegate(CalculateSum));
                smR16.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV14_AbregelungDCLeistungVerlust,
                                     strB + Res.RS_EB_PV14_AbregelungPDC + kWhIcon,
                                     2));
                resultGroups.Add(smR16);

                SimulationManagerResult smR17 = new SimulationManagerResult();
                smR17.DirectResultsList.Add(eb_pv.EB_PV15_AbregelungPAC, new ResultsDelegate(CalculateSum));
                smR17.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV15_AbregelungACLeistungVerlust,
                                     strB + Res.RS_EB_PV15_AbregelungPAC + kWhIcon,
                                     2));
                resultGroups.Add(smR17);

                SimulationManagerResult smR18 = new SimulationManagerResult();
                smR18.DirectResultsList.Add(eb_pv.EB_PV16_MPPAnpassung, new ResultsDelegate(CalculateSum));
                smR18.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV16_VerlustMPPAnpassung,
                                     strB + Res.RS_Verluste_durch + " " + Res.RS_EB_PV16_MPPAnpassung + kWhIcon,
                                     2));
                resultGroups.Add(smR18);

                SimulationManagerResult smR19 = new SimulationManagerResult();
                smR19.DirectResultsList.Add(eb_pv.EB_PV17_ErzeugtePVEnergie, new ResultsDelegate(CalculateSum));
                smR19.Loggings.Add(new SimulationManagerLogging(
                                     Probes.EnergieBilanz[0],
                                     Probes.EnergieBilanzZonePV[0] + path + Probes.sv_part_PV17_ErzeugteEnergie,
                                     strB + Res.RS_EB_PV17_ErzeugtePVEnergie + kWhIcon,
                                     2));
                resultGroups.Add(smR19);

                iMpp++;
                iMPP++;
              }
              else
                iMpp++;
            }
            iWr++;
          }
          iPvSystem++;
        }
      }

      // WR -Bilanz
      EnergiebilanzResultsWr eb_wr0 = Results.EnergiebilanzResultsWrs[0];
      // Inverter balance totals come from EnergiebilanzResultsWrs[0]. Per-inverter entries follow
      // from index 1 in the loop below.
      SimulationManagerResult simmgr2 = new SimulationManagerResult();
      simmgr2.DirectResultsList.Add(eb_wr0.EB_WR0_EingangsEnergie, new ResultsDelegate(CalculateSum));
      simmgr2.Loggings.Add(new SimulationManagerLogging(
                             Probes.EnergieBilanz[0],
                             Probes.sv_WR0_EingangsEnergie,
                             Res.RS_EB_WR0_EingangsEnergie + kWhIcon,
                             2));
      resultGroups.Add(simmgr2);

      SimulationManagerResult simmgr21 = new SimulationManagerResult();
      simmgr21.DirectResultsList.Add(eb_wr0.EB_WR1_AbweichungUzuUnenn, new ResultsDelegate(CalculateSum));
      simmgr21.Loggings.Add(new SimulationManagerLogging(
                              Probes.EnergieBilanz[0],
                              Probes.sv_WR1_VerlustAbweichungUVonUnenn,
                              Res.RS_EB_WR1_AbweichungUzuUnenn + kWhIcon,
                              2));
      resultGroups.Add(simmgr21);

      SimulationManagerResult simmgr3 = new SimulationManagerResult();
      simmgr3.DirectResultsList.Add(eb_wr0.EB_WR2_DCAC, new ResultsDelegate(CalculateSum));
      simmgr3.Loggings.Add(new SimulationManagerLogging(
                             Probes.EnergieBilanz[0],
                             Probes.sv_WR2_VerlustDCACWandlung,
                             Res.RS_EB_WR2_DCAC + kWhIcon,
                             2));
      resultGroups.Add(simmgr3);

      SimulationManagerResult simmgr4 = new SimulationManagerResult();
      simmgr4.DirectResultsList.Add(eb_wr0.EB_WR3_Eigenverbrauch, new ResultsDelegate(CalculateSum));
      simmgr4.Loggings.Add(new SimulationManagerLogging(
                             Probes.EnergieBilanz[0],
                             Probes.sv_WR3_VerlustEigenverbrauch,
                             Res.RS_EB_WR3_Eigenverbrauch + kWhIcon,
                             2));
      resultGroups.Add(simmgr4);

      SimulationManagerResult simmgr4b = new SimulationManagerResult();
      simmgr4b.DirectResultsList.Add(eb_wr0.EB_WR3_ZusätzlicheAbregelung, new ResultsDelegate(CalculateSum));
      simmgr4b.Loggings.Add(new SimulationManagerLogging(
                              Probes.EnergieBilanz[0],
                              Probes.sv_WR3_VerlustZusätzlicheAbregelung,
                              Res.RS_EB_WR3_ZusätzlicheAbregelung + kWhIcon,
                              2));
      resultGroups.Add(simmgr4b);

      SimulationManagerResult simmgr5 = new SimulationManagerResult();
      simmgr5.DirectResultsList.Add(eb_wr0.EB_WR4_VerkabelungAC, new ResultsDelegate(CalculateSum));
      // The probe is the same in both branches; only the label changes, to the total-cabling text
      // when IsGesamtverlust is set.
      if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
        simmgr5.Loggings.Add(new SimulationManagerLogging(Probes.EnergieBilanz[0], Probes.sv_WR4_VerlustACVerkabelung, Res.RS_EB_WR4_VerkabelungAC + kWhIcon, 2));
      else
        simmgr5.Loggings.Add(new SimulationManagerLogging(Probes.EnergieBilanz[0], Probes.sv_WR4_VerlustACVerkabelung, Res.RS_EB_WR4_Alternativ_VerkabelungGesamt + kWhIcon, 2));
      resultGroups.Add(simmgr5);

      SimulationManagerResult simmgr6 = new SimulationManagerResult();
      simmgr6.DirectResultsList.Add(eb_wr0.EB_WR5_PVEnergieAC, new ResultsDelegate(CalculateSum));
      // The feed-in variable fills two results: PV AC energy, summed as a whole, and fed-in
      // energy, summing only positive values. The per-inverter groups below split it the same way.
      simmgr6.DirectResultsList.Add(eb_wr0.EB_WR6_EingespeisteEnergie, new ResultsDelegate(CalculateSumOfPositiveValues));
      simmgr6.Loggings.Add(new SimulationManagerLogging(
                             Probes.EnergieBilanz[0],
                             Probes.sv_WR5_EingespeisteEnergie,
                             Res.RS_EB_WR5_EingespeisteEnergie + kWhIcon,
                             2));
      resultGroups.Add(simmgr6);

      if (anykindOfPvModel)
      {
        int iPvSystem = 0;
        // iWrTotal counts inverters across all systems and selects
        // EnergiebilanzResultsWrs[iWrTotal + 1], while iWr restarts for each system and is used in
        // the path. For example, the first inverter of the second system, after two inverters in
        // the first, has path "1" + separator + "0" and entry 3.
        int iWrTotal = 0;
        foreach (PvSystem pvSystem in systemList)
        {
          int iWr = 0;
          foreach (WrObj wr in pvSystem)
          {
            StringBuilder strB = new StringBuilder();
            strB.Append(wr.Inverter.Name + Res.RS_An_imSinneVon_VerbundenMit);
            // With no connected areas nothing is removed, and the label is the inverter name and
            // connection text followed directly by "): ".
            int namesStart = strB.Length;
            foreach (Guid Id in pvSystem.ConnectedModulAreaIDs)
            {
              strB.Append(ModelClass.Instance.PVModule.GetModulfeld(Id).ModulflaechenName + ", ");
            }
            // Removes the trailing ", " when at least one area name was appended.
            if (strB.Length > namesStart)
              strB.Remove(strB.Length - 2, 2);
            strB.Append("): ");

            string path = iPvSystem + Probes.PV_Interconnections_Separator + iWr;

            EnergiebilanzResultsWr eb_wr = this.Results.EnergiebilanzResultsWrs[iWrTotal + 1];
            // WR-Energiebilanz
            SimulationManagerResult sm1 = new SimulationManagerResult();
            sm1.DirectResultsList.Add(eb_wr.EB_WR0_EingangsEnergie, new ResultsDelegate(CalculateSum));
            sm1.Loggings.Add(new SimulationManagerLogging(
                               Probes.EnergieBilanz[0],
                               Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR0_EingangsEnergie,
                               strB + Res.RS_EB_WR0_EingangsEnergie + kWhIcon,
                               2));
            resultGroups.Add(sm1);

            SimulationManagerResult sm2 = new SimulationManagerResult();
            sm2.DirectResultsList.Add(eb_wr.EB_WR1_AbweichungUzuUnenn, new ResultsDelegate(CalculateSum));
            sm2.Loggings.Add(new SimulationManagerLogging(
                               Probes.EnergieBilanz[0],
                               Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR1_VerlustAbweichungUVonUnenn,
                               strB + Res.RS_Verluste_durch + Res.RS_EB_WR1_AbweichungUzuUnenn + kWhIcon,
                               2));
            resultGroups.Add(sm2);

            SimulationManagerResult sm3 = new SimulationManagerResult();
            sm3.DirectResultsList.Add(eb_wr.EB_WR2_DCAC, new ResultsDelegate(CalculateSum));
            sm3.Loggings.Add(new SimulationManagerLogging(
                               Probes.EnergieBilanz[0],
                               Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR2_VerlustDCACWandlung,
                               strB + Res.RS_Verluste_durch + Res.RS_EB_WR2_DCAC + kWhIcon,
                               2));
            resultGroups.Add(sm3);

            SimulationManagerResult sm5 = new SimulationManagerResult();
            sm5.DirectResultsList.Add(eb_wr.EB_WR3_Eigenverbrauch, new ResultsDelegate(CalculateSum));
            sm5.Loggings.Add(new SimulationManagerLogging(
                               Probes.EnergieBilanz[0],
                               Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR3_VerlustEigenverbrauch,
                               strB + Res.RS_EB_WR3_Eigenverbrauch + kWhIcon,
                               2));
            resultGroups.Add(sm5);

            SimulationManagerResult sm5b = new SimulationManagerResult();
            sm5b.DirectResultsList.Add(eb_wr.EB_WR3_ZusätzlicheAbregelung, new ResultsDelegate(CalculateSum));
            sm5b.Loggings.Add(new SimulationManagerLogging(
                                Probes.EnergieBilanz[0],
                                Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR3_VerlustZusätzlicheAbregelung,
                                strB + Res.RS_EB_WR3_ZusätzlicheAbregelung + kWhIcon,
                                2));
            resultGroups.Add(sm5b);

            SimulationManagerResult sm7 = new SimulationManagerResult();
            sm7.DirectResultsList.Add(eb_wr.EB_WR4_VerkabelungAC, new ResultsDelegate(CalculateSum));
            if (!ModelClass.Instance.ACNetz.IsGesamtverlust)
              sm7.Loggings.Add(new SimulationManagerLogging(
                                 Probes.EnergieBilanz[0],
                                 Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR4_VerlustACVerkabelung,
                                 strB + Res.RS_Verluste + Res.RS_EB_WR4_VerkabelungAC + kWhIcon,
                                 2));
            else
              sm7.Loggings.Add(new SimulationManagerLogging(
                                 Probes.EnergieBilanz[0],
                                 Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR4_VerlustACVerkabelung,
                                 strB + Res.RS_EB_WR4_Alternativ_VerkabelungGesamt + kWhIcon,
                                 2));
            resultGroups.Add(sm7);

            SimulationManagerResult sm6 = new SimulationManagerResult();
            sm6.DirectResultsList.Add(eb_wr.EB_WR5_PVEnergieAC, new ResultsDelegate(CalculateSum));
            sm6.DirectResultsList.Add(eb_wr.EB_WR6_EingespeisteEnergie, new ResultsDelegate(CalculateSumOfPositiveValues));
            sm6.Loggings.Add(new SimulationManagerLogging(
                               Probes.EnergieBilanz[0],
                               Probes.EnergieBilanzZoneWR[0] + path + Probes.sv_part_WR5_EingespeisteEnergie,
                               strB + Res.RS_EB_WR5_EingespeisteEnergie + kWhIcon,
                               2));
            resultGroups.Add(sm6);

            iWr++;
            iWrTotal++;
          }
          iPvSystem++;
        }
      }

      #endregion
    }

    /// <summary>
    /// Builds, per inverter in GetVerschaltung order, the generator area its trackers cover and the
    /// area-weighted module efficiency. These feed the PR and specific yield of each
    /// InverterResult. When the system has consumption, it then derives the self-consumption
    /// figures from results aggregated in the groups.
    /// </summary>
    public override void CalculateDerivedResults()
    {
      // für jedes Modulfeld ein eigener Eintrag; alles angelegte wird bereits hier berücksichtigt
      List<double> pvEffGeneratorware = new List<double>();
      // Both lists get one entry per inverter in the same order as InverterResults and are read
      // later by that position. alreadyConsideredModulfelder persists across all inverters, so an
      // area can be recognised when it comes up again.
      List<double> generatorAreaEffGeneratorware = new List<double>();
      List<Guid> alreadyConsideredModulfelder = new List<Guid>();

      foreach (PvSystem pvSystem in VerschaltungsGetter.GetVerschaltung())
      {
        foreach (WrObj wr in pvSystem)
        {
          double modFlaechewr = 0;
          double effModFlaechewr = 0;
          foreach (MPPTracker mpp in wr.MppListe)
          {
            // A tracker's share of its area is its module count times Haeufigkeit, divided by the
            // area's used module count, times the area's generator surface. For example, 10
            // modules, Haeufigkeit 2, and an area with 20 used modules and 100 m² give 20 / 20 ×
            // 100 = 100 m².
            double anzModulewr = wr.Haeufigkeit * mpp.AnzahlModule;
            double anzModJFWr = ModelClass.Instance.PVModule.GetModulfeld(mpp.ModuleAreaID).UsedModulAnzahl;
            // A tracker is skipped only when its area was already counted and its module count
            // equals the whole area's, within 1e-6. A tracker covering part of an area is still
            // counted even if that area was seen before.
            if (alreadyConsideredModulfelder.Contains(mpp.ModuleAreaID) //nur bereits gezählte Module können abgezogen werden - unerlwünschtek Module abziehen1
                && Math.Abs(anzModulewr - anzModJFWr) < 0.000001)
              continue;
            double modFlaechewt = (anzModulewr / anzModJFWr * ModelClass.Instance.PVModule.GetModulfeld(mpp.ModuleAreaID).GetGeneratorfläche());
            modFlaechewr += modFlaechewt;
            // Accumulates area times module efficiency, so the quotient stored below is an
            // area-weighted mean. For example, 60 m² at 0.20 plus 40 m² at 0.18 gives (12 + 7.2) /
            // 100 = 0.192.
            effModFlaechewr += (modFlaechewt * ModelClass.Instance.PVModule.GetModulfeld(mpp.ModuleAreaID).Modul.ModuleEfficiency.Value);
            alreadyConsideredModulfelder.Add(mpp.ModuleAreaID);
          }
          // Added for every inverter, even when each of its trackers was skipped, so positions
          // stay in step with the inverter order.
          generatorAreaEffGeneratorware.Add(modFlaechewr);
          pvEffGeneratorware.Add(effModFlaechewr / modFlaechewr);
        }
      }

      // PR combines AC energy, stand-by loss, reflection and irradiation on the module from the
      // constructor's groups with the area and efficiency lists, picked by this result's position
      // via IndexOf. The specific yield then replaces the value summed in the constructor; 15 kW
      // of DCPower is passed as 15000 W.
      foreach (InverterResult res in this.Results.InverterResults)
      {
        // PR 
        res.PR = SimulationResults.CalculatePr(res.PVGeneratorenergieAC, res.WrStandBy, res.MeteoReflexion, res.MeteoGlobalAufModul, pvEffGeneratorware[this.Results.InverterResults.IndexOf(res)], generatorAreaEffGeneratorware[this.Results.InverterResults.IndexOf(res)]);

        // Spez. Jahresertrag (DCPower is held in kW)
        res.SpezJahresErtrag = SimulationResults.CalculateSpezJahresErtrag(res.PVGeneratorenergieAC, res.DCPower * 1000); //W
      }

      // Without consumption none of the self-consumption figures are assigned.
      if (ModelClass.Instance.SystemData.HasConsumption)
      {
        // With a battery, direct self-consumption subtracts feed-in plus PV battery charge, then
        // curtailment, from the AC PV energy: 1000 − (400 + 150) − 50 = 400. Self-consumption also
        // counts battery-stored PV: 1000 − 400 = 600, a share of 600 / 1000 = 0.6. Solar coverage
        // is (consumption incl. stand-by − grid import) / consumption, e.g. (800 − 300) / 800 =
        // 0.625.
        if (ModelClass.Instance.SystemData.HasBatterySytem)
        {
          // DV - direkter Eigenverbrauch (online)
          Results.ResultsVerbrauch.DirekterEigenverbrauch = SimulationResult.Differenz(SimulationResult.Differenz(Results.PVGeneratorenergieAC, SimulationResult.Summe(Results.ResultsVerbrauch.Netzeinspeisung, Results.ResultsBattery.BatteryPVCharge)), Results.ResultsVerbrauch.EinspeiseAbregelung);
          Results.ResultsVerbrauch.Eigenverbrauch = SimulationResult.Differenz(Results.PVGeneratorenergieAC, Results.ResultsVerbrauch.Netzeinspeisung);
          Results.ResultsVerbrauch.Solaredeckungsrate = SimulationResult.Quotient(SimulationResult.Differenz(Results.VerbrauchInclWrStandBy, Results.ResultsVerbrauch.Netzbezug), Results.VerbrauchInclWrStandBy);
          Results.ResultsVerbrauch.Eigenverbrauchsanteil = SimulationResult.Quotient(SimulationResult.Differenz(Results.PVGeneratorenergieAC, Results.ResultsVerbrauch.Netzeinspeisung), Results.PVGeneratorenergieAC);
        }
        else
        {
          // Without a battery, self-consumption is taken from the load side as consumption incl.
          // stand-by minus grid import, e.g. 800 − 300 = 500. That gives coverage 500 / 800 =
          // 0.625 and, with 1000 PV AC, a share of 500 / 1000 = 0.5.
          Results.ResultsVerbrauch.Eigenverbrauch = SimulationResult.Differenz(Results.VerbrauchInclWrStandBy, Results.ResultsVerbrauch.Netzbezug);
          Results.ResultsVerbrauch.Solaredeckungsrate = SimulationResult.Quotient(Results.ResultsVerbrauch.Eigenverbrauch, Results.VerbrauchInclWrStandBy);
          Results.ResultsVerbrauch.Eigenverbrauchsanteil = SimulationResult.Quotient(Results.ResultsVerbrauch.Eigenverbrauch, Results.PVGeneratorenergieAC);
        }
      }
    }

    /// <summary>
    /// Builds a group with one result, its delegate and one logging whose last argument is fixed at
    /// 2. Here it is used for the total horizontal global irradiation of the meteo balance.
    /// </summary>
    private SimulationManagerResult GetSimulationManagerResult(SimulationResult result, ResultsDelegate calcMethod, string SimuName, string SimuProbe, string Infotext)
    {
      SimulationManagerResult SimMgr = new SimulationManagerResult();
      SimMgr.DirectResultsList.Add(result, calcMethod);
      SimMgr.Loggings.Add(new SimulationManagerLogging(SimuName, SimuProbe, Infotext, 2));
      return SimMgr;
    }
  }
}
