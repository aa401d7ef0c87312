/*
 * Turns a SimulationResults object into the SimResultsXML object tree and writes it to a file with
 * XmlSerializer. SaveSimulationResults copies the meteo, consumption, off-grid and battery series
 * one by one. It maps each per-module, per-inverter, per-cluster and energy-balance collection
 * into an array of matching XML nodes. Every series passes through CreateResultType, which turns
 * its yearly value and monthly values into strings with ToInvString. The target file is opened
 * only after the whole tree is built, so it is not touched if building throws.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.IO;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Serialization;
using QuareTix.Common;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Main.Serialization
{
    /// <summary>
    /// Carries no state, so one instance can write any number of result files.
    /// </summary>
    class SimulationResultsXmlWriter
    {
        /// <summary>
        /// Builds the complete XML tree in memory and then serializes it to filepath. Only the
        /// innermost series are null-checked, in CreateResultType. The containers read here
        /// (ResultsMeteo, ResultsVerbrauch, ResultsOffGrid, ResultsBattery and each result
        /// collection) must be non-null, because their members are read directly.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        internal void SaveSimulationResults(string filepath, SimulationResults simulationResults)
        {
            // This is the root object that XmlSerializer writes; each section below is attached to
            // it before serialization starts.
            SimResultsXML simresultXml = new SimResultsXML();
            // Meteo
            simresultXml.ModelString = simulationResults.ModelString;
            // Both model strings are copied as they are, without any conversion.
            simresultXml.ModelStringWithoutShadow = simulationResults.ModelStringWithoutShadow;
            // The section object must exist before its series are assigned; otherwise the
            // following assignments would throw a NullReferenceException.
            simresultXml.MeteoResults = new SimResultsXMLMeteoResults();
            // Only horizontal irradiation and outside temperature are taken over from
            // ResultsMeteo.
            simresultXml.MeteoResults.EinstrahlungHor = CreateResultType(simulationResults.ResultsMeteo.EinstrahlungHor);
            simresultXml.MeteoResults.Aussentemperatur = CreateResultType(simulationResults.ResultsMeteo.Aussentemperatur);
            // Verbrauch Ergebnisse
            simresultXml.VerbrauchResults = new SimResultsXMLVerbrauchResults();
            // A series that is null in the results becomes an empty ResultType rather than making
            // the save fail.
            simresultXml.VerbrauchResults.Eigenverbrauch = CreateResultType(simulationResults.ResultsVerbrauch.Eigenverbrauch);
            simresultXml.VerbrauchResults.Verbrauch = CreateResultType(simulationResults.ResultsVerbrauch.Verbrauch);
            simresultXml.VerbrauchResults.VerbrauchGeregelt = CreateResultType(simulationResults.ResultsVerbrauch.VerbrauchGeregelt);
            simresultXml.VerbrauchResults.Netzbezug = CreateResultType(simulationResults.ResultsVerbrauch.Netzbezug);
            simresultXml.VerbrauchResults.Netzeinspeisung = CreateResultType(simulationResults.ResultsVerbrauch.Netzeinspeisung);
            simresultXml.VerbrauchResults.Solaredeckungsrate = CreateResultType(simulationResults.ResultsVerbrauch.Solaredeckungsrate);
            simresultXml.VerbrauchResults.Eigenverbrauchsanteil = CreateResultType(simulationResults.ResultsVerbrauch.Eigenverbrauchsanteil);
            simresultXml.VerbrauchResults.DirekterEigenverbrauch = CreateResultType(simulationResults.ResultsVerbrauch.DirekterEigenverbrauch);
            simresultXml.VerbrauchResults.EinspeiseAbregelung = CreateResultType(simulationResults.ResultsVerbrauch.EinspeiseAbregelung);
            // Off-grid values are written unconditionally, whatever was simulated; any series that
            // is null comes out as an empty ResultType.
            simresultXml.OffGridResults = new SimResultsXMLOffGridResults();
            simresultXml.OffGridResults.ClusterEnergyGiven = CreateResultType(simulationResults.ResultsOffGrid.ClusterEnergyGiven);
            simresultXml.OffGridResults.ClusterEnergyTaken = CreateResultType(simulationResults.ResultsOffGrid.ClusterEnergyTaken);
            simresultXml.OffGridResults.Zusatzgeneratorenergie = CreateResultType(simulationResults.ResultsOffGrid.Zusatzgeneratorenergie);
            simresultXml.OffGridResults.Brennstoffverbrauch = CreateResultType(simulationResults.ResultsOffGrid.Brennstoffverbrauch);
            simresultXml.OffGridResults.PVGeneratorenergie_geregelt = CreateResultType(simulationResults.ResultsOffGrid.PVGeneratorenergie_geregelt);
            simresultXml.OffGridResults.Systemswirkungsgrad = CreateResultType(simulationResults.ResultsOffGrid.Systemwirkungsgrad);
            simresultXml.OffGridResults.Systemverluste = CreateResultType(simulationResults.ResultsOffGrid.Systemverluste);
            simresultXml.OffGridResults.PVGeneratorenergieAC = CreateResultType(simulationResults.ResultsOffGrid.PVGeneratorenergieAC);
            simresultXml.OffGridResults.SpezJahresErtrag = CreateResultType(simulationResults.ResultsOffGrid.SpezJahresErtrag);
            simresultXml.OffGridResults.WrStandBy = CreateResultType(simulationResults.ResultsOffGrid.WrStandBy);
            // Modul Ergebnisse
            simresultXml.PVModuleResult = new SimResultsXMLPVModuleResult[simulationResults.ResultsPVModule.Count];
            int countModules = 0;
            foreach (PVModuleResult pvModule in simulationResults.ResultsPVModule)
            {
                // Each slot gets its own node object before its series are assigned, since a new
                // array of a reference type holds only nulls.
                simresultXml.PVModuleResult[countModules] = new SimResultsXMLPVModuleResult();
                simresultXml.PVModuleResult[countModules].EinstrahlungGeneigt = CreateResultType(pvModule.EinstrahlungGeneigt);
                simresultXml.PVModuleResult[countModules].Modultemperatur = CreateResultType(pvModule.Modultemperatur);
                simresultXml.PVModuleResult[countModules].EinstrahlungGeneigtOhneVerschattungUndReflexion =
                    CreateResultType(pvModule.EinstrahlungGeneigtOhneVerschattungUndReflexion);
                countModules++;
            }
            //Inverter Ergebnisse
            simresultXml.InverterResult = new SimResultsXMLInverterResult[simulationResults.InverterResults.Count];
            int countInverters = 0;
            foreach (InverterResult inverter in simulationResults.InverterResults)
            {
                simresultXml.InverterResult[countInverters] = new SimResultsXMLInverterResult();
                simresultXml.InverterResult[countInverters].PVGeneratorenergieAC = CreateResultType(inverter.PVGeneratorenergieAC);
                simresultXml.InverterResult[countInverters].WrStandBy = CreateResultType(inverter.WrStandBy);
                simresultXml.InverterResult[countInverters].PR = CreateResultType(inverter.PR);
                simresultXml.InverterResult[countInverters].SpezJahresErtrag = CreateResultType(inverter.SpezJahresErtrag);
                simresultXml.InverterResult[countInverters].MeteoReflexion = CreateResultType(inverter.MeteoReflexion);
                simresultXml.InverterResult[countInverters].MeteoGlobalAufModul = CreateResultType(inverter.MeteoGlobalAufModul);
                // DCPower is a single number, so it is written directly as a string rather than as
                // a yearly and monthly ResultType.
                simresultXml.InverterResult[countInverters].DCPower = inverter.DCPower.ToInvString();
                countInverters++;
            }
            // Cluster Ergebnisse
            simresultXml.ClusterResult = new SimResultsXMLClusterResult[simulationResults.ClusterResults.Count];
            int countCluster = 0;
            foreach (ClusterResult cluster in simulationResults.ClusterResults)
            {
                simresultXml.ClusterResult[countCluster] = new SimResultsXMLClusterResult();
                simresultXml.ClusterResult[countCluster].SOC = CreateResultType(cluster.SOC);
                simresultXml.ClusterResult[countCluster].BatterieSchonbetrieb = CreateResultType(cluster.BatterieSchonbetrieb);
                simresultXml.ClusterResult[countCluster].Zyklenbelastung = CreateResultType(cluster.Zyklenbelastung);
                simresultXml.ClusterResult[countCluster].LebensdauerBatterie = CreateResultType(cluster.LebensdauerBatterie);
                countCluster++;
            }
            //Batterie Ergebnisse
            simresultXml.BatteryResult = new SimResultsXMLBatteryResult();
            simresultXml.BatteryResult.BatteryDischarge = CreateResultType(simulationResults.ResultsBattery.BatteryDischarge);
            simresultXml.BatteryResult.BatteryGridCharge = CreateResultType(simulationResults.ResultsBattery.BatteryGridCharge);
            simresultXml.BatteryResult.BatteryPVCharge = CreateResultType(simulationResults.ResultsBattery.BatteryPVCharge);
            simresultXml.BatteryResult.Lebensdauer = CreateResultType(simulationResults.ResultsBattery.Lebensdauer);
            simresultXml.BatteryResult.Soc = CreateResultType(simulationResults.ResultsBattery.Soc);
            simresultXml.BatteryResult.Soc10 = CreateResultType(simulationResults.ResultsBattery.Soc10);
            simresultXml.BatteryResult.Zyklenbelastung = CreateResultType(simulationResults.ResultsBattery.Zyklenbelastung);
            // Energiebilanz PV Felder
            simresultXml.EnergiebilanzResultsPVFeld = new SimResultsXMLEnergiebilanzResultsPVFeld[simulationResults.EnergiebilanzResultsPVFields.Count];
            int countPVFields = 0;
            foreach (EnergiebilanzResultsPVFeld pvFeld in simulationResults.EnergiebilanzResultsPVFields)
            {
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields] = new SimResultsXMLEnergiebilanzResultsPVFeld();
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields].EB_Meteo0_GlobalstrahlungHorizontal = CreateResultType(pvFeld.EB_Meteo0_GlobalstrahlungHorizontal);
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields].EB_Meteo1_AbweichungVomStandardspektrum = CreateResultType(pvFeld.EB_Meteo1_AbweichungVomStandardspektrum);
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields].EB_Meteo2_Aufständerung = CreateResultType(pvFeld.EB_Meteo2_Aufständerung);
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields].EB_Meteo3_Verschattung = CreateResultType(pvFeld.EB_Meteo3_Verschattung);
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields].EB_Meteo4_Reflexion = CreateResultType(pvFeld.EB_Meteo4_Reflexion);
                simresultXml.EnergiebilanzResultsPVFeld[countPVFields].EB_Meteo5_GlobalstrahlungAufModul = CreateResultType(pvFeld.EB_Meteo5_GlobalstrahlungAufModul);
                countPVFields++;
            }
            // Energiebilanz PV Verschaltungen
            simresultXml.EnergiebilanzResultsVerschaltung = new SimResultsXMLEnergiebilanzResultsVerschaltung[simulationResults.EnergiebilanzResultsVerschaltungen.Count];
            int countVerschaltung = 0;
            foreach (EnergiebilanzResultsVerschaltung verschaltung in simulationResults.EnergiebilanzResultsVerschaltungen)
            {
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung] = new SimResultsXMLEnergiebilanzResultsVerschaltung();
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV0_PVGlobalstrahlung = CreateResultType(verschaltung.EB_PV0_PVGlobalstrahlung);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV1_Verschmutzung = CreateResultType(verschaltung.EB_PV1_Verschmutzung);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV2_STCKonversion = CreateResultType(verschaltung.EB_PV2_STCKonversion);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV3_PVNennenergie = CreateResultType(verschaltung.EB_PV3_PVNennenergie);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV4_3D_Modulabschattung = CreateResultType(verschaltung.EB_PV4_3D_Modulabschattung);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV4_Teillast = CreateResultType(verschaltung.EB_PV4_Teillast);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV5_Temperatur = CreateResultType(verschaltung.EB_PV5_Temperatur);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV6_DiodenVerluste = CreateResultType(verschaltung.EB_PV6_DiodenVerluste);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV7_MismatchUser = CreateResultType(verschaltung.EB_PV7_MismatchUser);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV8_MismatchVerschaltung = CreateResultType(verschaltung.EB_PV8_MismatchVerschaltung);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV9_Stringverkabelung = CreateResultType(verschaltung.EB_PV9_Stringverkabelung);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV10_VerkabelungDC = CreateResultType(verschaltung.EB_PV10_VerkabelungDC);
                // The target property is spelled with oe, while the source property uses the
                // umlaut; both hold the same series.
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV11_MoeglichePVEnergie = CreateResultType(verschaltung.EB_PV11_MöglichePVEnergie);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV12_AbregelungU = CreateResultType(verschaltung.EB_PV12_AbregelungU);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV13_AbregelungI = CreateResultType(verschaltung.EB_PV13_AbregelungI);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV14_AbregelungPDC = CreateResultType(verschaltung.EB_PV14_AbregelungPDC);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV15_AbregelungPAC = CreateResultType(verschaltung.EB_PV15_AbregelungPAC);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV16_MPPAnpassung = CreateResultType(verschaltung.EB_PV16_MPPAnpassung);
                simresultXml.EnergiebilanzResultsVerschaltung[countVerschaltung].EB_PV17_ErzeugtePVEnergie = CreateResultType(verschaltung.EB_PV17_ErzeugtePVEnergie);
                countVerschaltung++;
            }
            // Wechselrichter
            simresultXml.EnergiebilanzResultsWr = new SimResultsXMLEnergiebilanzResultsWr[simulationResults.EnergiebilanzResultsWrs.Count];
            int countWr = 0;
            foreach (EnergiebilanzResultsWr wr in simulationResults.EnergiebilanzResultsWrs)
            {
                simresultXml.EnergiebilanzResultsWr[countWr] = new SimResultsXMLEnergiebilanzResultsWr();
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR0_EingangsEnergie = CreateResultType(wr.EB_WR0_EingangsEnergie);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR1_AbweichungUzuUnenn = CreateResultType(wr.EB_WR1_AbweichungUzuUnenn);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR2_DCAC = CreateResultType(wr.EB_WR2_DCAC);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR3_Eigenverbrauch = CreateResultType(wr.EB_WR3_Eigenverbrauch);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR3_ZusätzlicheAbregelung = CreateResultType(wr.EB_WR3_ZusätzlicheAbregelung);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR4_VerkabelungAC = CreateResultType(wr.EB_WR4_VerkabelungAC);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR5_EingespeisteEnergie = CreateResultType(wr.EB_WR5_PVEnergieAC);
                simresultXml.EnergiebilanzResultsWr[countWr].EB_WR5_EingespeisteEnergie = CreateResultType(wr.EB_WR6_EingespeisteEnergie);
                countWr++;
            }
            // mögliche PV Energie ohne Verschattung: Dient zur Überprüfung der EB
            simresultXml.AvailablePVEnergyWithoutShadow = simulationResults.AvailablePVEnergyWithoutShadow.ToInvString();
            //Open File for writing and save results
            using (var sw = new StreamWriter(filepath))
            {
                // The serializer is built for SimResultsXML on each call; the element names in the
                // file come from that type's members and any serialization attributes on them.
                var serializer = new System.Xml.Serialization.XmlSerializer(typeof(SimResultsXML));
                serializer.Serialize(sw, simresultXml);
            }
        }

        //Diese Methode erstellt für ein SimulationResult einen ResultType
        //Dieser setzt sich zusammen aus dem Jahreswert und den Monatswerten
        [MethodImpl(MethodImplOptions.NoInlining)]
        private ResultType CreateResultType(SimulationResult simulationResult)
        {
            // A null series yields a fresh ResultType with nothing copied into it, so the save
            // continues instead of failing.
            if (simulationResult == null)
                return new ResultType();

            ResultType result = new ResultType();
            // The first pass adds one empty ValueType per monthly value, so the array length
            // always equals MonthlyValuesSI.Length; a twelve-month series gives twelve entries,
            // and an empty one gives an empty array.
            List<QuareTix.PV.Serialization.ValueType> monthlyValues = new List<QuareTix.PV.Serialization.ValueType>();
            for (int i = 0; i < simulationResult.MonthlyValuesSI.Length; i++)
            {
                monthlyValues.Add(new QuareTix.PV.Serialization.ValueType());
            }
            result.MonthlyValues = monthlyValues.ToArray();
            // The yearly value goes through ToInvString, the same conversion used for each monthly
            // value.
            result.YearlyValue = simulationResult.YearlyValueSI.ToInvString();
            int index = 0;
            // In the second pass, index walks the array in step with the monthly values. For
            // values 1.5 and 2.0, entry 0 gets the string for 1.5 and entry 1 the string for 2.0.
            foreach (double y in simulationResult.MonthlyValuesSI)
            {
                result.MonthlyValues[index].value = y.ToInvString();
                index++;
            }
            return result;
        }
    }
}
