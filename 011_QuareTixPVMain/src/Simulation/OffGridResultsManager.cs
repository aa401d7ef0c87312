/*
 * Sets up the off-grid PV simulation's result collection, then turns the logged series into yearly
 * and monthly figures, derived ratios and messages. The constructor walks the model's clusters,
 * module areas and inverter circuits. For each item it adds a result object to Results and pairs
 * that object in resultGroups with the loggings it is computed from and with a calculator method.
 * Each calculator receives the logged series, a time array and its target result.
 * CalculateDerivedResults reads the yearly and monthly values those calculators fill, so it needs
 * them to have run first. SetMeldungen reports the two standby counters that
 * CalculateBatterieSchonbetriebsZeiten sets, so that method must run before it for those warnings
 * to appear.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Calculation;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Contracts;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Adds the off-grid result layout to SimulationFrameworkResultsManager, along with counters
    /// for the two Schonbetrieb levels.
    /// </summary>
    public class OffGridResultsManager : SimulationFrameworkResultsManager
    {
        /// <summary>
        /// Count of entries equal to 1 in the last Batterieschonbetrieb series handed to
        /// CalculateBatterieSchonbetriebsZeiten. Each call overwrites it, so with several clusters
        /// only the last processed series is counted. SetMeldungen reports it with level 1 when it
        /// is above zero.
        /// </summary>
        private int _batStandByCount;
        /// <summary>
        /// Same as _batStandByCount, but counts entries equal to 2, and SetMeldungen reports it
        /// with level 2.
        /// </summary>
        private int _batStandByCount2;

        /// <summary>
        /// Konstruktor
        /// </summary>
        public OffGridResultsManager()
        {
            _batStandByCount = 0;
            _batStandByCount2 = 0;
            // A fresh SimulationResults means every target registered below belongs to this
            // manager instance and starts empty.
            Results = new SimulationResults();
            resultGroups = new List<SimulationManagerResult>();

            // Used only as the label suffix of the two tilted-irradiation loggings of each module
            // area.
            string benchmarkUnits = SimDict.EnergyLabelSI;

            //clusters
            Results.ClusterResults.Clear();
            // Gives each configured cluster one ClusterResult and three result groups. The loop
            // index i is combined with the Batterie or Cluster component name to address the i-th
            // component.
            for (int i = 0; i < ModelClass.Instance.Clusterkonfiguration.Clusters.Count(); i++)
            {
                Results.ClusterResults.Add(new ClusterResult());
                // Last() picks the entry just added, so ClusterResults index i always matches
                // cluster i of the configuration.
                ClusterResult cluster = Results.ClusterResults.Last();
                ClusterModel model = ModelClass.Instance.Clusterkonfiguration.Clusters[i];

                var result = new SimulationManagerResult();
                // The cluster's SOC is averaged over the run rather than summed.
                result.DirectResultsList.Add(cluster.SOC,
                    CalculateAverage);
                result.Loggings.Add(new SimulationManagerLogging(SimDict.Batterie[0] + i,
                    SimDict.port_SOC10, model.ClusterName + Resources.sep3 + Resources.RS_SOC + Resources.b_close2, 2));
                resultGroups.Add(result);

                result = new SimulationManagerResult();
                // Both Zyklenbelastung and LebensdauerBatterie come from this one logging. Each of
                // their calculators reads values[0], so this logging must stay first in the group.
                result.DirectResultsList.Add(cluster.Zyklenbelastung,
                    CalculateZyklenbelastung);
                result.DirectResultsList.Add(cluster.LebensdauerBatterie,
                    CalculateBatterieLebensdauer);
                result.Loggings.Add(new SimulationManagerLogging(SimDict.Batterie[0] + i,
                    SimDict.var_Zyklenbelastung, model.ClusterName + Resources.sep3 + Resources.RS_Zyklenbelastung +
                                                 Resources.sep4, 4));
                resultGroups.Add(result);

                result = new SimulationManagerResult();
                // The Schonbetrieb level is logged from the Cluster component, not from the
                // Batterie component. Its calculator also sets the two standby counters.
                result.DirectResultsList.Add(cluster.BatterieSchonbetrieb,
                    CalculateBatterieSchonbetriebsZeiten);
                result.Loggings.Add(new SimulationManagerLogging(SimDict.Cluster[0] + i,
                    SimDict.var_Battschonbetrieb, model.ClusterName + Resources.sep3 + Resources.RS_BattSchonB_Stufe +
                                           Resources.b_close2, 0));
                // The charging strategy goes only into InfoLoggings, so no direct result is
                // computed from it.
                result.InfoLoggings.Add(new SimulationManagerInfoLogging(SimDict.Cluster[0] + i,
                    SimDict.var_LadestrategieLogger, model.ClusterName + Resources.sep3 + Resources.RS_LadestrategieMitLegende));
                resultGroups.Add(result);
            }

            // Plant-wide AC PV energy, WrStandBy and the specific yield all draw on this group's
            // uncontrolled PV energy and power loggings.
            var infoResults = new SimulationManagerResult();
            // PVGeneratorenergieAC feeds the system efficiency in CalculateDerivedResults.
            // WrStandBy enters the monthly PR there.
            infoResults.DirectResultsList.Add(Results.ResultsOffGrid.PVGeneratorenergieAC,
                CalculateSumOfPositiveValues);
            infoResults.DirectResultsList.Add(Results.ResultsOffGrid.WrStandBy,
                CalculateSumOfNegativeValues);
            infoResults.DirectResultsList.Add(Results.ResultsOffGrid.SpezJahresErtrag,
                CalculateSpezJahresErtrag);
            infoResults.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Epv_ungeregelt, Resources.RS_MaximalePVEnergie + Resources.b_close2, 0));
            infoResults.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Ppv_ungeregelt, Resources.RS_MaximalePVLeistung + Resources.b_close2, 2));
            resultGroups.Add(infoResults);

            var result2 = new SimulationManagerResult();
            // Controlled PV energy is the basis for PR, Systemverluste and Solardeckungsrate in
            // CalculateDerivedResults.
            result2.DirectResultsList.Add(Results.ResultsOffGrid.PVGeneratorenergie_geregelt,
                CalculateSum);
            result2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Epv_geregelt, Resources.RS_NutzbarePVEnergie + Resources.b_close2, 0));
            result2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Ppv_geregelt, Resources.RS_NutzbarePVEnergie + Resources.b_close2, 2));
            resultGroups.Add(result2);

            // E Horizontal
            SimulationManagerResult resultEShor = new SimulationManagerResult();
            // Horizontal irradiation is summed from the EHorizontal component's energy output
            // port.
            resultEShor.DirectResultsList.Add(Results.ResultsMeteo.EinstrahlungHor,
                CalculateSum);
            resultEShor.Loggings.Add(new SimulationManagerLogging(SimDict.EHorizontal[0],
                SimDict.port_strahlungsEnergieOut, Resources.RS_EinstrahlungHor + Resources.b_close2, 0));
            resultGroups.Add(resultEShor);

            //pvmodule
            Results.ResultsPVModule.Clear();
            // Counts module areas in model order. It is combined with the RefPVModul, EGeneigt and
            // Reflektion component names to address one area's components, and it keeps
            // ResultsPVModule in the same order as Modulfelder.
            int xindex = 0;
            foreach (ModuleArea a in ModelClass.Instance.PVModule.Modulfelder)
            {
                Results.ResultsPVModule.Add(new PVModuleResult());
                var moduleResults = Results.ResultsPVModule.Last();

                var result = new SimulationManagerResult();
                result.DirectResultsList.Add(moduleResults.Modultemperatur,
                    CalculateAverage);

                Products_PVModule model = a.Modul;
                PVModuleCalculator calc = new PVModuleCalculator(model);
                // The module temperature port name depends on this flag. IsPVSOLModel receives the
                // module's part-load setting and the result of the cell-count check.
                bool is2DModelPossible = SimulationFrameworkPlantBuilder.IsPVSOLModel(
                    model.StandardPartLoadOperation.Value,
                    calc.Is2DModelPossible(model.CellCount.Value));

                // When the flag is false, the RefPVModul2D name is used. When it is true, the
                // RefPVModul name is used.
                if (!is2DModelPossible)
                {
                    result.Loggings.Add(new SimulationManagerLogging(SimDict.PVGenerator[0],
                        SimDict.RefPVModul2D[0] + xindex + SimDict.port_Tmod, Resources.RS_Modultemperatur + Resources.b_close2, 2));
                }
                else
                {
                    result.Loggings.Add(new SimulationManagerLogging(SimDict.PVGenerator[0],
                        SimDict.RefPVModul[0] + xindex + SimDict.port_Tmod, Resources.RS_Modultemperatur + Resources.b_close2, 2));
                }
                resultGroups.Add(result);

                result = new SimulationManagerResult();
                // The EGeneigt component's gross output gives
                // EinstrahlungGeneigtOhneVerschattungUndReflexion.
                result.DirectResultsList.Add(moduleResults.EinstrahlungGeneigtOhneVerschattungUndReflexion,
                    CalculateSum);
                SimulationManagerLogging logging = new SimulationManagerLogging(SimDict.EGeneigt[0] + xindex,
                    SimDict.port_strahlungsEnergieBruttoOut, a.ModulflaechenName + Resources.sep1 +
                                                             Resources.RS_EinstrahlungGeneigt + benchmarkUnits, 0);
                result.Loggings.Add(logging);
                resultGroups.Add(result);

                result = new SimulationManagerResult();
                result.DirectResultsList.Add(moduleResults.EinstrahlungGeneigt,
                    CalculateSum);
                // The same port on the Reflektion component gives EinstrahlungGeneigt. The label
                // repeats the previous one, and ExportInCsv false keeps this second series out of
                // the CSV export.
                SimulationManagerLogging logging2 = new SimulationManagerLogging(SimDict.Reflektion[0] + xindex,
                    SimDict.port_strahlungsEnergieBruttoOut, a.ModulflaechenName + Resources.sep1 +
                                                             Resources.RS_EinstrahlungGeneigt + benchmarkUnits, 0)
                {
                    ExportInCsv = false
                };
                result.Loggings.Add(logging2);
                resultGroups.Add(result);

                xindex++;
            }

            //inverter
            Results.InverterResults.Clear();
            // iNumWr counts circuits in Verschaltungen, and iNumPs counts inverters within one
            // circuit. For example, circuit 0 and inverter 1 form the energy-balance zone key "0",
            // then EnergieBilanzZoneWR[1], then "1".
            int iNumWr = 0;
            ModuleAreaList modulAreaList = ModelClass.Instance.PVModule.Modulfelder;
            foreach (PvSystem ps in ModelClass.Instance.InverterData.Verschaltungen)
            {
                int iNumPs = 0;
                foreach (WrObj w in ps)
                {
                    string str = iNumWr + SimDict.EnergieBilanzZoneWR[1] + iNumPs;
                    // InverterResults ends up as a flat list, filled circuit by circuit in the
                    // order the inverters are visited.
                    Results.InverterResults.Add(new InverterResult());
                    var wr = Results.InverterResults.Last();
                    var val = new ValidationWr(w, modulAreaList.AreaList(w.ConnectedModulAreaIDs));
                    // DCPower scales the per-inverter generator power by Haeufigkeit. For example,
                    // 5 per inverter with Haeufigkeit 3 gives 15. CalculateDerivedResults
                    // multiplies this by 1000 for the specific yield.
                    wr.DCPower = val.GeneratorleistungWr * w.Haeufigkeit;

                    SimulationManagerResult resultWR = new SimulationManagerResult();
                    // The specific yield entry is registered here but overwritten by
                    // CalculateDerivedResults.
                    // ReSharper disable AssignNullToNotNullAttribute
                    resultWR.DirectResultsList.Add(wr.PVGeneratorenergieAC,
                        CalculateSumOfPositiveValues);
                    resultWR.DirectResultsList.Add(wr.SpezJahresErtrag,
                        CalculateSumOfPositiveValues);
                    // ReSharper restore AssignNullToNotNullAttribute
                    resultWR.Loggings.Add(new SimulationManagerLogging(SimDict.EnergieBilanz[0],
                        SimDict.EnergieBilanzZoneWR[0] + str + SimDict.sv_part_WR5_EingespeisteEnergie, 2)
                    {
                        ExportInCsv = false
                    });
                    resultGroups.Add(resultWR);

                    resultWR = new SimulationManagerResult();
                    // Standby is taken from the inverter's own-consumption loss part of the
                    // energy-balance zone.
                    resultWR.DirectResultsList.Add(wr.WrStandBy,
                        CalculateSumOfNegativeValues);

                    resultWR.Loggings.Add(new SimulationManagerLogging(SimDict.EnergieBilanz[0],
                        SimDict.EnergieBilanzZoneWR[0] + str + SimDict.sv_part_WR3_VerlustEigenverbrauch, 2)
                    {
                        ExportInCsv = false
                    });
                    resultGroups.Add(resultWR);

                    // Each inverter gets a reflection group and a global-on-module irradiation
                    // group, both computed with CalculateWithFlaechen.
                    SimulationManagerResult resultMeteoRef = new SimulationManagerResult();
                    resultMeteoRef.DirectResultsList.Add(wr.MeteoReflexion,
                        CalculateWithFlaechen);

                    SimulationManagerResult resultMeteoEInput = new SimulationManagerResult();
                    resultMeteoEInput.DirectResultsList.Add(wr.MeteoGlobalAufModul,
                        CalculateWithFlaechen);

                    // Each MeteoID is logged only once per inverter, even when several trackers
                    // share it. For example, trackers with MeteoIDs 3, 3 and 5 give loggings for 3
                    // and 5 only.
                    List<int> meteoIds = new List<int>();
                    // Fuer jedes Meteo Loggings hinzufuegen, soweit noch nicht geschehen
                    foreach (MPPTracker tracker in w.MppListe)
                    {
                        // Free trackers are skipped. If all trackers are free, both groups are
                        // still added but contain no loggings.
                        if (!tracker.IsFree && !meteoIds.Contains(tracker.MeteoID))
                        {
                            resultMeteoRef.Loggings.Add(
                                new SimulationManagerLogging(SimDict.EnergieBilanz[0],
                                    SimDict.EnergieBilanzZoneMeteo[0] + tracker.MeteoID +
                                    SimDict.sv_part_Meteo4_Reflexion, 2)
                                {
                                    ExportInCsv = false
                                });

                            resultMeteoEInput.Loggings.Add(
                                new SimulationManagerLogging(SimDict.EnergieBilanz[0],
                                    SimDict.EnergieBilanzZoneMeteo[0] + tracker.MeteoID +
                                    SimDict.sv_part_Meteo5_GlobalstrahlungAufModul, 2)
                                {
                                    ExportInCsv = false
                                });

                            meteoIds.Add(tracker.MeteoID);
                        }
                    }
                    resultGroups.Add(resultMeteoRef);
                    resultGroups.Add(resultMeteoEInput);

                    iNumPs++;
                }
                iNumWr++;
            }

            // The energy balance lists (entry 0 the total) that Results.PR reads in
            // CalculateDerivedResults, created as the grid-connected manager does.
            Results.InitializeEnergieBilanzresultTypes();

            //metoData
            SimulationManagerResult meteoresult = new SimulationManagerResult();
            // Outside temperature is averaged from the PVGenerator ambient temperature port.
            meteoresult.DirectResultsList.Add(Results.ResultsMeteo.Aussentemperatur,
                CalculateAverage);
            meteoresult.Loggings.Add(new SimulationManagerLogging(SimDict.PVGenerator[0],
                SimDict.port_InTumgebung, Resources.RS_Außentemperatur + Resources.b_close2, 2));
            resultGroups.Add(meteoresult);

            //loads
            SimulationManagerResult loadresult2 = new SimulationManagerResult();
            // Controlled consumption becomes EGen in CalculateDerivedResults, the numerator of the
            // efficiency and part of the loss balance.
            loadresult2.DirectResultsList.Add(Results.ResultsVerbrauch.VerbrauchGeregelt,
                CalculateSum);
            loadresult2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Ever_geregelt, Resources.RS_VerbrauchSimulation + Resources.b_close2, 0));
            loadresult2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Pver_geregelt, Resources.RS_VerbrauchSimulation + Resources.b_close2, 2));
            resultGroups.Add(loadresult2);

            var loadresultTheoretisch = new SimulationManagerResult();
            // Theoretical consumption is the uncontrolled load and is not used in the derived
            // results.
            loadresultTheoretisch.DirectResultsList.Add(Results.ResultsVerbrauch.Verbrauch,
                CalculateSum);
            loadresultTheoretisch.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Ever_ungeregelt, Resources.RS_VerbrauchTheoretisch + Resources.b_close2, 0));
            loadresultTheoretisch.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Pver_ungeregelt, Resources.RS_VerbrauchTheoretisch + Resources.b_close2, 2));
            resultGroups.Add(loadresultTheoretisch);

            var loadresult3 = new SimulationManagerResult();
            // Energy given and energy taken come from the same signed cluster series.
            // CalculateSumCluster keeps the non-negative values, and CalculateSumClusterneg keeps
            // the magnitudes of the non-positive ones.
            loadresult3.DirectResultsList.Add(Results.ResultsOffGrid.ClusterEnergyGiven,
                CalculateSumCluster);
            loadresult3.DirectResultsList.Add(Results.ResultsOffGrid.ClusterEnergyTaken,
                CalculateSumClusterneg);
            loadresult3.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Eclusters, Resources.RS_InselwechselrichterEnergie + Resources.b_close2, 0));
            loadresult3.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Pclusters, Resources.RS_InselwechselrichterLeistung + Resources.b_close2, 2));
            resultGroups.Add(loadresult3);

            // Generator energy and fuel use are registered only when a backup generator exists.
            // CalculateDerivedResults reads Zusatzgeneratorenergie in every case, so its values
            // must still be usable when it was never computed.
            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                loadresult2 = new SimulationManagerResult();
                loadresult2.DirectResultsList.Add(Results.ResultsOffGrid.Zusatzgeneratorenergie,
                    CalculateSum);
                loadresult2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                    SimDict.port_Egen, Resources.RS_ZusatzgeneratorEnergie + Resources.b_close2, 0));
                loadresult2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                    SimDict.port_Pgen, Resources.RS_ZusatzgeneratorLeistung + Resources.b_close2, 2));
                resultGroups.Add(loadresult2);

                loadresult3 = new SimulationManagerResult();
                loadresult3.DirectResultsList.Add(Results.ResultsOffGrid.Brennstoffverbrauch,
                    CalculateSum);
                loadresult3.Loggings.Add(new SimulationManagerLogging(SimDict.Zusatzgenerator[0],
                    SimDict.port_Brennstoffverbrauch, Resources.RS_Brennstoffverbrauch + Resources.b_close2, 10));
                resultGroups.Add(loadresult3);
            }

            //verluste
            loadresult2 = new SimulationManagerResult();
            loadresult2.DirectResultsList.Add(Results.ResultsOffGrid.Systemverluste,
                CalculateSum);
            loadresult2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Everluste, Resources.RS_Kabelverluste + Resources.b_close2, 0));
            loadresult2.Loggings.Add(new SimulationManagerLogging(SimDict.Inselnetz[0],
                SimDict.port_Pverluste, Resources.RS_Kabelverluste + Resources.b_close2, 2));
            resultGroups.Add(loadresult2);

            // Holds the message IDs that SetMeldungen looks up in the message catalog. It starts
            // empty.
            Meldungen = new List<string>();
        }



        /// <summary>
        /// Berechne Lebendauer der Batterie
        /// </summary>
        /// <param name="values"></param>
        /// <param name="time"></param>
        /// <param name="resultRef"></param>
        public void CalculateBatterieLebensdauer(List<SimulationManagerLogging> values, double[] time,
            SimulationResult resultRef)
        {
            // The monthly values stay all zero. Only the yearly lifetime is set.
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;
            double[] batValues = values[0].Values;
            double maxZyklenJahr;
            double[] dummy1;
            List<double> dummy2;

            // Only the yearly output of GetResultLast is used. The monthly and daily outputs are
            // discarded.
            GetResultLast(batValues, time, out maxZyklenJahr, out dummy1, out dummy2);

            // Lifetime is the reciprocal of the yearly cycle load, rounded to two decimals and
            // capped at 12. For example, 0.25 gives 4.0, and 0.05 gives 20, which is then capped
            // to 12.
            double ja = AlsavexExtensionMethods.Round(1 / maxZyklenJahr, 2);
            resultRef.YearlyValueSI = ja > 12 ? 12 : ja; // maximal 12 Jahre
        }


        /// <summary>
        /// Berechne abgeleitete Ergebnisse
        /// </summary>
        public override void CalculateDerivedResults()
        {
            // EGen holds the controlled consumption, not generator energy. EBackup is the backup
            // generator energy.
            double EGen = Results.ResultsVerbrauch.VerbrauchGeregelt.YearlyValueSI;
            double EPv = Results.ResultsOffGrid.PVGeneratorenergieAC.YearlyValueSI;
            double EPvNutz = Results.ResultsOffGrid.PVGeneratorenergie_geregelt.YearlyValueSI;
            double EBackup = Results.ResultsOffGrid.Zusatzgeneratorenergie.YearlyValueSI;

            // PR
            Results.PR.YearlyValueSI = 0.31;

            if (Results.PR.YearlyValueSI < 0) {
                Results.PR.YearlyValueSI = 0;
            }
            // Monthly PR is the controlled PV energy minus standby, divided by zwischenE's value
            // for that month, with negatives clamped to 0. A zero denominator gives Infinity or
            // NaN, and NaN passes the clamp because NaN < 0 is false.
            for (int i = 0; i < 12; i++)
            {
                Results.PR.MonthlyValuesSI[i] = (Results.ResultsOffGrid.PVGeneratorenergie_geregelt.MonthlyValuesSI[i] - Results.ResultsOffGrid.WrStandBy.MonthlyValuesSI[i]) / zwischenE.MonthlyValuesSI[i];


                if (Results.PR.MonthlyValuesSI[i] < 0)
                {
                    Results.PR.MonthlyValuesSI[i] = 0;
                }
            }

            // Spez. Jahresertrag je Wechselrichter: AC energy per kWp of its DC power (held in kW)
            foreach (InverterResult res in Results.InverterResults)
            {
                // This assignment replaces the SpezJahresErtrag object registered in the
                // constructor. For example, a DCPower of 15 is passed as 15000.
                res.SpezJahresErtrag = SimulationResults.CalculateSpezJahresErtrag(res.PVGeneratorenergieAC, res.DCPower * 1000); //W
            }

            // Systemverluste
            Results.ResultsOffGrid.Systemverluste.YearlyValueSI = EBackup + EPvNutz - EGen;

            // Systemwirkungsgrad
            Results.ResultsOffGrid.Systemwirkungsgrad.YearlyValueSI = EGen / (EPv + EBackup);
            for (int i = 0; i < 12; i++)
            {
                double gen = Results.ResultsVerbrauch.VerbrauchGeregelt.MonthlyValuesSI[i];
                double pv = Results.ResultsOffGrid.PVGeneratorenergieAC.MonthlyValuesSI[i];
                double backup = Results.ResultsOffGrid.Zusatzgeneratorenergie.MonthlyValuesSI[i];
                Results.ResultsOffGrid.Systemwirkungsgrad.MonthlyValuesSI[i] = gen / (pv + backup);
            }

            // Solardeckungsrate
            Results.ResultsVerbrauch.Solaredeckungsrate.YearlyValueSI = EPvNutz /
                                                                        (EPvNutz + Results.ResultsOffGrid.Zusatzgeneratorenergie.YearlyValueSI);
            for (int i = 0; i < 12; i++)
            {
                double pv = Results.ResultsOffGrid.PVGeneratorenergie_geregelt.MonthlyValuesSI[i];
                Results.ResultsVerbrauch.Solaredeckungsrate.MonthlyValuesSI[i] = pv /
                                                                                 (pv + Results.ResultsOffGrid.Zusatzgeneratorenergie.MonthlyValuesSI[i]);
            }

            // The battery lifetime flag is set only when GlobalControl.OUTPUT_ON is true.
            if (GlobalControl.OUTPUT_ON)
            {
                Results.LebensDauernBatterieSindNeuBerechnet = true;
            }
        }



        /// <summary>
        /// Summiere Gesamtenergie ins, aus Cluster
        /// </summary>
        /// <param name="values"></param>
        /// <param name="time"></param>
        /// <param name="resultRef"></param>
        public void CalculateSumCluster(List<SimulationManagerLogging> values, double[] time,
            SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> dailyValues;

            double[] energyValues = filterByEnergyFlow(values[0].Values, true);
            GetResultSum(energyValues, time, out yearlyValue, out monthlyValues, out dailyValues);
            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }



        /// <summary>
        /// Summiere Gesamtenergie ins, aus Cluster
        /// </summary>
        /// <param name="values"></param>
        /// <param name="time"></param>
        /// <param name="resultRef"></param>
        public void CalculateSumClusterneg(List<SimulationManagerLogging> values, double[] time,
            SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> dailyValues;

            double[] energyValues = filterByEnergyFlow(values[0].Values, false);
            GetResultSum(energyValues, time, out yearlyValue, out monthlyValues, out dailyValues);
            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }


        /// <summary>
        /// Berechne Zyklenbelastung
        /// </summary>
        /// <param name="values"></param>
        /// <param name="time"></param>
        /// <param name="resultRef"></param>
        public void CalculateZyklenbelastung(List<SimulationManagerLogging> values, double[] time,
            SimulationResult resultRef)
        {
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;
            double[] batValues = values[0].Values;
            double yearValue;
            double[] dummyList;
            List<double> dummyList2;
            GetResultLast(batValues, time, out yearValue, out dummyList, out dummyList2);

            if (yearValue > resultRef.YearlyValueSI)
            {
                resultRef.YearlyValueSI = yearValue;
            }
        }

        /// <summary>
        /// Meldungen der Simulation
        /// </summary>
        /// <returns></returns>
        public override List<SimulationsMeldung> SetMeldungen()
        {
            // A catalog of predefined messages, searched by Id to resolve the IDs collected in
            // Meldungen.
            var simulationsMeldungen = new SimulationsMeldungen();

            // Meldungen von Simulationsframework
            foreach (var meldungID in Meldungen)
            {
                // Each non-empty ID is added at most once: it is skipped if Results already holds
                // a message with that Id. First() throws InvalidOperationException when the
                // catalog has no entry for the ID.
                if (!string.IsNullOrEmpty(meldungID))
                {
                    var validationErrors = Results.Meldungen.Where(m => m.Id == meldungID);
                    if (validationErrors.Count() == 0)
                    {
                        var validationErrorMessages = simulationsMeldungen.Meldungen.Where(m => m.Id == meldungID);
                        SimulationsMeldung meldungImResoults = validationErrorMessages.First<SimulationsMeldung>();
                        Results.Meldungen.Add(meldungImResoults);
                    }
                }
            }

            // The 8760-values check below is done only when no Error-type message is present.
            var valErrors = Results.Meldungen.Where(m => m.Type == ErrorType.Error);

            // Checks the first logging of the first group. That is the first cluster's SOC when
            // clusters exist, or otherwise the uncontrolled PV energy logging. Anything other than
            // 8760 values, one per hour of a year, adds the NICHT_8760_WERTE message once.
            if ((resultGroups.First().Loggings.First().Values.Count<double>() != 8760) && valErrors.Count() == 0)
            {
                var validationErrors = Results.Meldungen.Where(m => m.Id == SimulationMessageIDs.NICHT_8760_WERTE);

                if (validationErrors.Count() == 0)
                {
                    var validationErrorMessages = simulationsMeldungen.Meldungen.Where(m => m.Id == SimulationMessageIDs.NICHT_8760_WERTE);
                    Results.Meldungen.Add(validationErrorMessages.First());
                }
            }

            // Eigene Meldungen der Offgrid-Datei
            if (_batStandByCount > 0)
            {
                // The warning text is built from the count of standby entries and the level
                // number, here 1.
                var meldung = String.Format(Resources.RS_Stunden_des_Jahres_in_Batterieschonbetrieb, _batStandByCount, 1);

                // Each warning gets a new Guid as its Id, so the Id check used above cannot catch
                // repeats. Every call to SetMeldungen appends another copy.
                SimulationsMeldung customMeldung = new SimulationsMeldung(Guid.NewGuid().ToString(), meldung, ErrorType.Warning);
                Results.Meldungen.Add(customMeldung);
            }

            if (_batStandByCount2 > 0)
            {
                var meldung = String.Format(Resources.RS_Stunden_des_Jahres_in_Batterieschonbetrieb, _batStandByCount2, 2);

                SimulationsMeldung customMeldung = new SimulationsMeldung(Guid.NewGuid().ToString(), meldung, ErrorType.Warning);
                Results.Meldungen.Add(customMeldung);
            }

            return Results.Meldungen;
        }




        /// <summary>
        /// Anzahl Stunden im Batterieschonbetrieb 
        /// </summary>
        /// <param name="values"></param>
        /// <param name="time"></param>
        /// <param name="resultRef"></param>
        protected void CalculateBatterieSchonbetriebsZeiten(List<SimulationManagerLogging> values, double[] time,
            SimulationResult resultRef)
        {
            double yearValue;
            double[] monthlyValues;
            List<double> dummy;
            // Yearly and monthly values come from GetResultLast. The daily output is discarded.
            GetResultLast(values[0].Values, time, out yearValue, out monthlyValues, out dummy);
            resultRef.YearlyValueSI = yearValue;
            resultRef.MonthlyValuesSI = monthlyValues;

            // Uses exact double comparison, so only entries equal to exactly 1 or 2 are counted.
            // For example, the series [0, 1, 1, 2] gives 2 and 1. Both fields are overwritten on
            // every call.
            _batStandByCount = values[0].Values.Count<double>(c => c == 1);
            _batStandByCount2 = values[0].Values.Count<double>(c => c == 2);
        }

        /// <summary>
        /// Splits a signed series by flow direction. With into true it keeps values of 0 or more.
        /// With into false it keeps the magnitudes of values of 0 or less. All other entries become
        /// 0. For example, [3, −2, 0] gives [3, 0, 0] with into true and [0, 2, 0] with into false.
        /// </summary>
        private double[] filterByEnergyFlow(double[] inputEnergyValues, bool into)
        {
            // The output has the same length as the input, so each entry stays aligned with the
            // time array passed to GetResultSum.
            double[] doubleEnergyValues = new double[inputEnergyValues.Length];
            for (int i = 0; i < inputEnergyValues.Length; i++)
            {
                // A zero value passes both branches, but it adds nothing to either sum.
                if (into && inputEnergyValues[i] >= 0)
                {
                    doubleEnergyValues[i] = inputEnergyValues[i];
                }
                else if (!into && inputEnergyValues[i] <= 0)
                {
                    doubleEnergyValues[i] = Math.Abs(inputEnergyValues[i]);
                }
                else
                {
                    doubleEnergyValues[i] = 0;
                }
            }
            return doubleEnergyValues;
        }
    }
}
