/*
 * Builds the off-grid result views: a simulation group of tables and line charts, and an economy
 * group that is added only when financial analysis is switched on. The constructor fills the
 * shared simulation tables first, then builds the groups that read them and adds each one to the
 * inherited ResultsTree. ShowResults and the economy table both draw on the off-grid economy model
 * that the constructor captures. Chart data comes from tables on SimulationResults, and each
 * per-cluster row or chart is matched to the cluster configuration by its position in the list.
 */
using QuareTix.Common;
using QuareTix.PV.Main.Economy;
using QuareTix.PV.Main.EconomyOffGrid;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Properties;
using Infragistics.UltraChart.Shared.Styles;
using System.Collections.Generic;
using System.Data;

namespace QuareTix.PV.Main.Results
{
    public class ResultsOffGridPresenter : ResultsDataPresenter
    {
        /// <summary>
        /// Captured once in the constructor, before CreateEconomyGroup runs, because that group and
        /// ShowResults read costs and the product list from it.
        /// </summary>
        private readonly EconomyOffGridModel _economyOffGridModel;

        #region Constructor and Destructor

        public ResultsOffGridPresenter()
        {
            // Must run before CreateSimulationGroup, because the charts are built from the
            // consumption, cluster and PV tables that this call fills.
            SimulationResults.FillResultsTables();
            _economyOffGridModel = ModelClass.Instance.EconomyOffGridModel;
            CreateSimulationGroup();

            // Without financial analysis the tree holds only the simulation group, but ShowResults
            // still reads the economy model.
            if (!ModelClass.Instance.SystemData.WithFinancialAnalysis)
                return;

            CreateEconomyGroup();
        }

        #endregion

        public override void ShowResults(IErgebnisView view)
        {
            // Holds label and value pairs in turn, eight pairs and so sixteen entries, and the
            // view presumably reads them two at a time.
            var ergebnisse = new List<string>();

            ergebnisse.Add(Resources.RS_Brennstoffkosten);
            ergebnisse.Add(_economyOffGridModel.JahresBrennstoffkosten.ToCurrencyString() + @" / " + Resources.RS_Jahr);

            ergebnisse.Add(Resources.RS_SummeInvestitionkosten);
            ergebnisse.Add(_economyOffGridModel.Gesamtkosten.ToCurrencyString());

            ergebnisse.Add(Resources.RS_SpezifischeKosten);
            ergebnisse.Add(_economyOffGridModel.SpezKosten.ToCurrencyString() + @" / " + Resources.RS_kWh);

            ergebnisse.Add(Resources.RS_PVGeneratorEnergie);
            ergebnisse.Add(ModelClass.Instance.Result.SimulationResults.ResultsOffGrid.PVGeneratorenergie_geregelt.ValueAndUnitInCurrentUnitSystemPerYear());

            ergebnisse.Add(Resources.RS_SpezJahresertrag);
            ergebnisse.Add($"{ModelClass.Instance.Result.SimulationResults.ResultsOffGrid.SpezJahresErtrag.ValueAndUnitInCurrentUnitSystem()} {Resources.RS_kWp}");

            ergebnisse.Add(Resources.RS_Anlagennutzungsgrad);
            ergebnisse.Add(ModelClass.Instance.Result.SimulationResults.PR.ValueAndUnitInCurrentUnitSystem(1));

            ergebnisse.Add(Resources.RS_Systemwirkungsgrad);
            ergebnisse.Add(ModelClass.Instance.Result.SimulationResults.ResultsOffGrid.Systemwirkungsgrad.ValueAndUnitInCurrentUnitSystem(1));

            ergebnisse.Add(Resources.RS_SolareDeckungsrate);
            ergebnisse.Add(ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Solaredeckungsrate.ValueAndUnitInCurrentUnitSystem(1));

            view.Ergebnisse = ergebnisse;
            view.DiagrammResults = Ertragsdiagramm;
        }

        /// <summary>
        /// Extends the base chart list with consumption, optional backup generator, battery
        /// inverter and PV energy charts, then adds one state-of-charge chart per cluster table.
        /// All charts share the month axis label.
        /// </summary>
        protected List<Diagramm> CreateDiagrammeSimulation()
        {
            var diagramme = base.CreateDiagrammeSimulation();

            var unitName = Resources.RS_Monat;

            var yAchsenBeschriftung = SimulationResults.ResultsVerbrauch.Verbrauch.UnitNameInCurrentUnitSystem;
            Diagramm diagramm = new Diagramm(SimulationResults.VerbrauchTable, Resources.RS_VerbraucherEnergie, yAchsenBeschriftung, unitName) 
            { 
                ChartType = ChartType.LineChart, 
                Legende = new List<string> {Resources.RS_VerbrauchTheoretisch, Resources.RS_VerbrauchSimulation} 
            };
            diagramm.ChartType = ChartType.LineChart;
            diagramme.Add(diagramm);

            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                // Added only for systems with a backup generator, so the number of charts depends
                // on that flag.
                diagramm = new Diagramm(SimulationResults.ZusatzgeneratorenergieTable, Resources.RS_ZusatzgeneratorEnergie, yAchsenBeschriftung, unitName)
                {
                    ChartType = ChartType.LineChart
                };
                diagramme.Add(diagramm);
            }

            var legende = new List<string> {Resources.RS_AbgegebeneEnergie, Resources.RS_AufgenommeneEnergie};
            diagramm = new Diagramm(SimulationResults.ClusterEnergyTable, Resources.RS_EnergieAusDenBatteriewechselrichtern, yAchsenBeschriftung, unitName) 
            { 
                ChartType = ChartType.LineChart,
                Legende = legende 
            };
            diagramme.Add(diagramm);

            // Only this chart sets IsPartOfReport to true.
            legende = new List<string> {Resources.RS_MaximalePVEnergie, Resources.RS_NutzbarePVEnergie};
            diagramm = new Diagramm(SimulationResults.PvGeneratorenergieTable, Resources.RS_PVGeneratorEnergie, yAchsenBeschriftung, unitName) 
            { 
                ChartType = ChartType.LineChart,
                Legende = legende,
                IsPartOfReport = true
            };
            diagramme.Add(diagramm);

            // Reads the unit from the first cluster result, so at least one cluster result must
            // exist or the index throws.
            var yAchsenBeschriftungSoc = SimulationResults.ClusterResults[0].SOC.UnitNameInCurrentUnitSystem;

            // Runs i from 1 to Count and uses i - 1 as the index. With two tables, i takes the
            // values 1 and 2, and table 0 gets the name of cluster 0 and table 1 the name of
            // cluster 1. Clusters must have at least as many entries as ClusterTables.
            for (var i = 1; i < SimulationResults.ClusterTables.Count + 1; i++)
            {
                legende = new List<string> { Resources.RS_SOC };
                diagramm = new Diagramm(SimulationResults.ClusterTables[i - 1], ModelClass.Instance.Clusterkonfiguration.Clusters[i - 1].ClusterName, yAchsenBeschriftungSoc, unitName) 
                { 
                    ChartType = ChartType.LineChart,
                    Legende = legende 
                };
                diagramme.Add(diagramm);
            }

            return diagramme;
        }

        protected void CreateEconomyGroup()
        {
            var resultsGroup = new ResultsGroup(Resources.RS_Wirtschaftlichkeitsanalyse, CreateGridEconomyResults());
            ResultsTree.Add(resultsGroup);
        }

        /// <summary>
        /// Builds a two-column table of read-only strings with the fill weights 40 and 20. It has
        /// three sections: system data, component counts and economy figures. Each section after
        /// the first starts with a blank row.
        /// </summary>
        protected ResultsGroup.ResultsTable CreateGridEconomyResults()
        {
            var result = new ResultsGroup.ResultsTable();

            var dc = new DataColumn { DataType = typeof (string), ReadOnly = true };
            result.Columns.Add(dc);
            dc = new DataColumn { DataType = typeof (string), ReadOnly = true };
            result.Columns.Add(dc);

            result.FillWeights.Add(40);
            result.FillWeights.Add(20);

            // Two empty strings that are added as a spacer row to separate the sections.
            var header = new[] { "", "" };
            result.AddHeaderRow(Resources.RS_Anlagendaten);

            var dr = result.NewRow();
            dr[0] = Resources.RS_Betrachtungszeitraum;
            // RS_Jahre is used as a format string, and the period value fills its placeholder.
            dr[1] = string.Format(Resources.RS_Jahre, _economyOffGridModel.Betrachtungszeitraum.Value);
            result.Rows.Add(dr);

            result.Rows.Add(header);
            result.AddHeaderRow(Resources.RS_Anzahl_Systemkomponeten);

            dr = result.NewRow();
            dr[0] = Resources.RS_Anzahl + @" " + Resources.RS_Module;
            dr[1] = AnzahlSystemkomponenten(TypeOfProduct.PvModule);
            result.Rows.Add(dr);
            dr = result.NewRow();
            dr[0] = Resources.RS_Anzahl + @" " + Resources.RS_WechselrichterPlural;
            dr[1] = AnzahlSystemkomponenten(TypeOfProduct.Solarwechselrichter);
            result.Rows.Add(dr);
            dr = result.NewRow();
            dr[0] = Resources.RS_Anzahl + @" " + Resources.RS_BatterieWRplural;
            dr[1] = AnzahlSystemkomponenten(TypeOfProduct.Batteriewechselrichter);
            result.Rows.Add(dr);
            dr = result.NewRow();
            dr[0] = Resources.RS_Anzahl + @" " + Resources.RS_Batterien;
            dr[1] = AnzahlSystemkomponenten(TypeOfProduct.Batterie);
            result.Rows.Add(dr);

            // With a backup generator, its count goes into the component section and the fuel cost
            // row goes first under the economy heading. Without one, only the heading is added.
            // The investment and specific cost rows below are added in both cases.
            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                dr = result.NewRow();
                dr[0] = Resources.RS_Anzahl + @" " + Resources.RS_Zusatzgeneratoren;
                dr[1] = AnzahlSystemkomponenten(TypeOfProduct.Zusatzgenerator);
                result.Rows.Add(dr);

                result.Rows.Add(header);
                result.AddHeaderRow(Resources.RS_Wirtschaftlichkeitsanalyse);

                dr = result.NewRow();
                dr[0] = Resources.RS_Brennstoffkosten;
                dr[1] = _economyOffGridModel.JahresBrennstoffkosten.ToCurrencyString() + @" / " + Resources.RS_Jahr;
                result.Rows.Add(dr);
            }
            else
            {
                result.Rows.Add(header);
                result.AddHeaderRow(Resources.RS_Wirtschaftlichkeitsanalyse);
            }
            dr = result.NewRow();
            dr[0] = Resources.RS_SummeInvestitionkosten;
            dr[1] = _economyOffGridModel.Gesamtkosten.ToCurrencyString();
            result.Rows.Add(dr);

            dr = result.NewRow();
            dr[0] = Resources.RS_SpezifischeKosten;
            dr[1] = _economyOffGridModel.SpezKosten.ToCurrencyString() + @" / " + Resources.RS_kWh;
            result.Rows.Add(dr);

            return result;
        }

        /// <summary>
        /// Returns a new table without columns or rows, whatever the flag, so the off-grid results
        /// show no energy balance grid.
        /// </summary>
        public override ResultsGroup.ResultsTable CreateGridEnergieBilanz(bool IsResultLogger)
        {
            return new ResultsGroup.ResultsTable();
        }

        /// <summary>
        /// Adds rows to the base simulation table for the backup generator, the battery and the
        /// whole system. Each Rows.Add passes two values, and DataRowCollection.Add throws when a
        /// row has more values than the table has columns.
        /// </summary>
        public ResultsGroup.ResultsTable CreateGridSimulation()
        {
            var result = base.CreateGridSimulation();

            result.Rows.Add(string.Empty, string.Empty);
            result.Rows.Add(Resources.RS_Zusatzgenerator, string.Empty);
            result.Rows.Add(Resources.RS_ZusatzgeneratorEnergie, SimulationResults.ResultsOffGrid.Zusatzgeneratorenergie.ValueAndUnitInCurrentUnitSystemPerYear());  
            result.Rows.Add(Resources.RS_Brennstoffverbrauch, SimulationResults.ResultsOffGrid.Brennstoffverbrauch.ValueAndUnitInCurrentUnitSystemPerYear());

            result.Rows.Add(string.Empty, string.Empty);
            result.Rows.Add(Resources.RS_Batterie, string.Empty);

            // Two separate loops put all lifetime rows before all cycle load rows. With clusters A
            // and B the order is lifetime A, lifetime B, cycle load A, cycle load B. The counter i
            // matches each result to the cluster name at the same position.
            var i = 0;
            foreach (var clusterResult in SimulationResults.ClusterResults)
            {
                var clusterResult1 = clusterResult;
                var clusterTitle = ModelClass.Instance.Clusterkonfiguration.Clusters[i].ClusterName;
                // The lifetime value with its unit is placed into the RS_Jahre format string.
                result.Rows.Add(Resources.RS_BatterieLebensdauer + " " + clusterTitle, string.Format(Resources.RS_Jahre, clusterResult1.LebensdauerBatterie.ValueAndUnitInCurrentUnitSystem(1)));
                i++;
            }
            i = 0;
            foreach (var clusterResult in SimulationResults.ClusterResults)
            {
                var clusterResult1 = clusterResult;
                var clusterTitle = ModelClass.Instance.Clusterkonfiguration.Clusters[i].ClusterName;
                result.Rows.Add(Resources.RS_Zyklenbelastung + " " + clusterTitle, clusterResult1.Zyklenbelastung.ValueAndUnitInCurrentUnitSystem(1));
                i++;
            }

            result.Rows.Add(string.Empty, string.Empty);
            result.Rows.Add(Resources.RSGesamtAnlage, string.Empty);
            result.Rows.Add(Resources.RS_Systemwirkungsgrad, SimulationResults.ResultsOffGrid.Systemwirkungsgrad.ValueAndUnitInCurrentUnitSystem(1));  
            result.Rows.Add(Resources.RS_Systemverluste, SimulationResults.ResultsOffGrid.Systemverluste.ValueAndUnitInCurrentUnitSystem());

            return result;
        }

        /// <summary>
        /// Pairs the base simulation table with the charts built in this class, then appends the
        /// group to ResultsTree.
        /// </summary>
        protected void CreateSimulationGroup()
        {
            var table = base.CreateGridSimulation();
            var diagramm = CreateDiagrammeSimulation();
            var resultsGroup = new ResultsGroup(Resources.RS_Simulation, table, diagramm);
            ResultsTree.Add(resultsGroup);
        }

        /// <summary>
        /// Creates an empty wrapper, hands it to EconomyMapping along with the off-grid economy
        /// model, and returns whatever MapOffGrid gives back in place of the first wrapper.
        /// </summary>
        [System.Reflection.Obfuscation(ApplyToMembers = false)]
        public override EconomyWrapper MappingOfEconomy()
        {
            var economyWrapper = new EconomyWrapper();

            var mapping = new EconomyMapping(economyWrapper, ModelClass.Instance.EconomyOffGridModel);
            economyWrapper = mapping.MapOffGrid();

            return economyWrapper;
        }

        /// <summary>
        /// Adds up, for every product of the given type, the value that AnzahlLebensdauer returns
        /// for the analysis period. The result is 0 when the product list is empty or has no
        /// product of that type.
        /// </summary>
        private int AnzahlSystemkomponenten(TypeOfProduct typeOfProduct)
        {
            int anzahl = 0;

            foreach (ProduktMitPreis produkt in _economyOffGridModel.ProdukteMitPreis)
            {
                if (produkt.TypeOfProduct == typeOfProduct)
                {
                    // Reads the period through ModelClass.Instance and not through the captured
                    // field, so it uses whichever economy model the singleton holds at the time of
                    // the call.
                    anzahl += produkt.AnzahlLebensdauer(ModelClass.Instance.EconomyOffGridModel.Betrachtungszeitraum.Value);
                }
            }

            return anzahl;
        }
    }
}
