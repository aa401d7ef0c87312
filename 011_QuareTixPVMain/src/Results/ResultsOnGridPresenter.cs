/*
 * Builds the result screens for a grid-connected system. The constructor fills ResultsTree with a
 * simulation group, then an energy-balance group and an economy group when their settings are on;
 * each group holds a main grid, optional diagrams and optional sub-tables. Data comes from the
 * ModelClass.Instance singleton (simulation results, PV module, economy model, system data) and
 * from the eco wrapper. MappingOfEconomy must fill eco before CreateEconomyGroup runs, because the
 * economy rows and diagrams read it. Energy-balance sub-tables are matched to PV systems,
 * inverters and MPP trackers by walking them in the same order as the nested lists the simulation
 * produces. The wide yearly cash-flow table is split into stacked five-year blocks.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using QuareTix.Common;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.Economy;
using QuareTix.PV.Main.EconomyPVSOL;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Simulation;
using QuareTix.PV.Main.Results;
using QuareTix.Common.Forms;
using System.Data;
using Infragistics.Win.UltraWinGrid;
using Infragistics.UltraChart.Shared.Styles;
using QuareTix.PV.Main.Inverter;
using QuareTix.Common.UnitConversion;
using System.Globalization;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Results
{
    /// <summary>
    /// Presenter whose constructor builds the whole results tree at once. ShowResults only reads
    /// the finished state, so it depends on the constructor having run.
    /// </summary>
    public class ResultsOnGridPresenter : ResultsDataPresenter
    {

        /// <summary>
        /// beinhaltet die neuen Wirtschaftlichkeitsberechnungen (kommt aus global. Modelklasse)
        /// </summary>
        EconomyWrapper eco;

        /// <summary>
        /// Initializes a new instance of the <see cref="ResultsOnGridPresenter"/> class.
        /// </summary>
        public ResultsOnGridPresenter()
        {
            // A default wrapper keeps eco non-null when financial analysis is off, so ShowResults
            // can still read its properties. It is replaced below only when the financial analysis
            // flag is set.
            this.eco = new EconomyWrapper();

            // The simulation group is added first, so it comes first in ResultsTree. The graph
            // list reads the simulation results directly and does not depend on any group.
            this.CreateSimulationGroup();
            this.CreateCustomGraphStringList();
            // The energy-balance group depends only on the feature flag and is built before the
            // economy group, so it sits between the other two in the tree.
            if (FeatureSettings.Inst.WithEnergyBalance)
            {
                this.CreateEnergieBilanzGroup();
            }
            // Mapping has to come before CreateEconomyGroup, because the cash-flow table,
            // key-figure rows and diagrams it builds all read this.eco.
            if (ModelClass.Instance.SystemData.WithFinancialAnalysis)
            {
                this.eco = this.MappingOfEconomy();
                this.CreateEconomyGroup();
            }
        }
        /// <summary>
        /// Decides whether MappingOfEconomy fills the wrapper from the economy model's results or
        /// leaves it empty.
        /// </summary>
        private bool pvsolEconomyIsSelected()
        {
            return ModelClass.Instance.SystemData.WithPVSOLEconomy;
        }
        /// <summary>
        /// Both flags must be set. This gates the yearly electricity-cost diagram in
        /// CreateDiagrammeEconomy.
        /// </summary>
        private bool pvsolEconomyWithConsumptionIsSelected()
        {
            return ModelClass.Instance.SystemData.WithPVSOLEconomy && ModelClass.Instance.SystemData.HasConsumption;
        }
        /// <summary>
        /// Füllt die übergebene View mit den Ergebnisdaten
        /// </summary>
        /// <param name="view">Die View</param>
        public override void ShowResults(QuareTix.PV.Main.GUI.IErgebnisView view)
        {
            // A flat list of alternating label and value strings. Index 0 is a label, index 1 its
            // value, and so on, so every Add below must come in pairs.
            List<string> ergebnis = new List<string>();

            string EigenBzwGesmainkapital = string.Empty;
            string EigenBzwGesmainkapitalWert = string.Empty;

            // The return-rate pair is shown only when the borrowed-capital share is below 1. For
            // example, a share of 0.4 adds the label and value. A share of 1 leaves both strings
            // empty, so the label/value pairing still holds.
            double cradit = ModelClass.Instance.EconomyModel.GetFremdkapitalAnteil(ModelClass.Instance.PVModule.GesamtGeneratorleistung);
            if (cradit < 1)
            {
                // The label depends on whether there is borrowed capital; the value shown next to
                // it comes from Eigenkapitalrendite in both cases.
                EigenBzwGesmainkapital = eco.HatFremdkapital ? Properties.Resources.RS_Eigenkapitalrendite : Properties.Resources.RS_Gesamtkapitalrendite;
                // The leading "" turns the concatenation into string conversion of Wert followed
                // directly by Unit, with no separator.
                EigenBzwGesmainkapitalWert = "" + eco.Eigenkapitalrendite.Wert + eco.Eigenkapitalrendite.Unit;
            }

            ergebnis.Add(EigenBzwGesmainkapital);
            ergebnis.Add(EigenBzwGesmainkapitalWert);
            ergebnis.Add(Properties.Resources.RS_Gesamtverguetung);
            ergebnis.Add("" + eco.EinspeiseverguetungImErstenJahr.Wert + eco.EinspeiseverguetungImErstenJahr.Unit);
            ergebnis.Add(Properties.Resources.RS_KumulierterCashflow);
            ergebnis.Add("" + eco.KumulierterCashFlow.Wert + eco.KumulierterCashFlow.Unit);
            ergebnis.Add(Properties.Resources.RS_PVGeneratorEnergie);
            ergebnis.Add(this.SimulationResults.PVGeneratorenergieAC.ValueAndUnitInCurrentUnitSystemPerYear());
            ergebnis.Add(Properties.Resources.RS_SpezJahresertrag);
            // Rounds the specific yield to two decimals and appends the kWp resource text after
            // it.
            ergebnis.Add("" + this.SimulationResults.SpezJahresErtrag.ValueAndUnitInCurrentUnitSystem(2) + Properties.Resources.RS_kWp);
            ergebnis.Add(Properties.Resources.RS_Anlagennutzungsgrad);
            ergebnis.Add(this.SimulationResults.PR.ValueAndUnitInCurrentUnitSystem());
            ergebnis.Add(Properties.Resources.RS_Netzbezug);
            ergebnis.Add(this.SimulationResults.ResultsVerbrauch.Netzbezug.ValueAndUnitInCurrentUnitSystemPerYear());
            ergebnis.Add(Properties.Resources.RS_Netzeinspeisung);
            ergebnis.Add(this.SimulationResults.ResultsVerbrauch.Netzeinspeisung.ValueAndUnitInCurrentUnitSystemPerYear());
            // The view receives the flat list plus the yield diagram inherited from the base
            // presenter.
            view.Ergebnisse = ergebnis;
            view.DiagrammResults = this.Ertragsdiagramm;
        }
        /// <summary>
        /// The simulation group has a grid and diagrams but no sub-tables, so null is passed for
        /// that argument.
        /// </summary>
        protected void CreateSimulationGroup()
        {
            ResultsGroup.ResultsTable DataGrid = this.CreateGridSimulation();
            List<Diagramm> diagramme = this.CreateDiagrammeSimulation();

            ResultsGroup group = new ResultsGroup(Properties.Resources.RS_4_ErgebnisseDerSimulation, DataGrid, diagramme, null);
            this.ResultsTree.Add(group);
        }

        /// <summary>
        /// Builds the empty four-column layout used by the energy-balance tables. The fill weights
        /// 40/20/10/10 line up with the four columns in order.
        /// </summary>
        private ResultsGroup.ResultsTable CreateGridGeneral()
        {
            ResultsGroup.ResultsTable result = new ResultsGroup.ResultsTable();
            result.Columns.Add(Properties.Resources.RS_SCHRITT1);
            result.AddNumericColumn(Properties.Resources.RS_SCHRITT2, typeof(String));
            result.Columns.Add(Properties.Resources.RS_SCHRITT3);
            result.AddNumericColumn(Properties.Resources.RS_SCHRITT4, typeof(String));
            result.FillWeights.Add(40);
            result.FillWeights.Add(20);
            result.FillWeights.Add(10);
            result.FillWeights.Add(10);
            // Sign classifier for cell text. It tries a plain parse in the current culture, then a
            // parse after removing the RS_SCHRITT5 text. A value parsed as 3.2 gives 1, -0.5 gives
            // -1, and zero or any non-numeric label gives 0.
            result.GetPositiveNegative = delegate(string a)
            {
                double b;
                if (double.TryParse(a, out b))
                {
                    if (b > 0)
                        return 1;
                    else if (b < 0)
                        return -1;
                    else
                        return 0;
                }
                else if (double.TryParse(a.Replace(Properties.Resources.RS_SCHRITT5, string.Empty), out b))
                {
                    if (b > 0)
                        return 1;
                    else if (b < 0)
                        return -1;
                    else
                        return 0;
                }
                else
                    return 0;
            };
            return result;
        }

        /// <summary>
        /// The group's sub-table list is the grid's own Tables collection. The cast throws
        /// InvalidCastException unless that collection really is a List of ResultsTable.
        /// </summary>
        protected void CreateEnergieBilanzGroup()
        {
            ResultsGroup.ResultsTable dataGrid = this.CreateGridEnergieBilanz(false);


            ResultsGroup group = new ResultsGroup(Properties.Resources.RS_MSG5, dataGrid, null, (List<ResultsGroup.ResultsTable>)dataGrid.Tables);
            this.ResultsTree.Add(group);
        }

        /// <summary>
        /// energieListen holds three parts: [0] energy/irradiation, [1] interconnection and [2]
        /// inverters. In each part, element 0 is the summary block and later elements are per-item
        /// blocks. With IsResultLogger set, the separators and extra summary rows are left out and
        /// only the raw blocks are copied.
        /// </summary>
        public override ResultsGroup.ResultsTable CreateGridEnergieBilanz(bool IsResultLogger)
        {
            SimulationResults result = ModelClass.Instance.Result.SimulationResults;
            List<List<List<string[]>>> energieListen = result.GenerateEnergieBilanzTable(IsResultLogger);

            ResultsGroup.ResultsTable DataGrid = CreateGridGeneral();
            // Four empty cells match the four columns from CreateGridGeneral and serve as a blank
            // separator row.
            object[] trenner = new object[] { string.Empty, string.Empty, string.Empty, string.Empty };

            List<List<string[]>> energieListe = energieListen[0];

            List<List<string[]>> energieListeVerschaltung = energieListen[1];
            List<List<string[]>> energieListeWechselrichter = energieListen[2];

            FillResultTable(DataGrid, energieListe[0]);

            if (!IsResultLogger)
            {

                DataGrid.Rows.Add(trenner);
                // Copies cells 1 and 2 of the last summary row under an empty label. The summary
                // list must not be empty, or Last throws.
                DataGrid.AddRow(string.Empty, energieListe[0].Last<string[]>()[1],
                    energieListe[0].Last<string[]>()[2],
                    string.Empty);

                // The total generator area is rounded to two decimals and appended to the label
                // text; the m² unit goes in the third column.
                DataGrid.AddRow(string.Empty, Properties.Resources.RS_Gesamt_Flaeche
                    + ModelClass.Instance.PVModule.GesamtGeneratorflaeche.
                        Round(2), Properties.Resources.RS_m2, string.Empty);

                // Repeats cells 1 and 2 of the first interconnection summary row, prefixed by the
                // inverter label. That block must therefore have at least one row.
                DataGrid.AddRow(string.Empty, Properties.Resources.RS_InverterNeu
                    + energieListeVerschaltung[0].First<string[]>()[1], energieListeVerschaltung[0].First<string[]>()[2],
                    string.Empty);


                DataGrid.Rows.Add(trenner);

            }

            // The interconnection summary follows the energy summary in the same grid, and the
            // inverter summary follows it after two separator rows.
            FillResultTable(DataGrid, energieListeVerschaltung[0]);

            if (!IsResultLogger)
            {

                DataGrid.Rows.Add(trenner);
                DataGrid.Rows.Add(trenner);

            }

            FillResultTable(DataGrid, energieListeWechselrichter[0]);

            // A count above 2 means at least two per-area blocks after the summary. With one
            // module area (count 2), no per-area sub-table is built. With a count of 3, areas 0
            // and 1 each get a block.
            if (energieListe.Count > 2)
            {
                ResultsGroup.ResultsTable einstrahlListe = CreateGridGeneral();
                einstrahlListe.TableName = Properties.Resources.RS_Einstrahlung;
                for (int i = 1; i < energieListe.Count; i++)
                {
                    ResultsGroup.ResultsTable table = CreateGridGeneral();
                    // Block i belongs to module area i-1, so the per-area blocks must be in the
                    // same order as Modulfelder.
                    string header = ModelClass.Instance.PVModule.Modulfelder[i - 1].ModulflaechenName;
                    table.TableName = header;
                    FillResultTable(table, energieListe[i]);
                    // Each area gets its own sub-table and is also appended to the combined
                    // irradiation table under a header row with the area name.
                    einstrahlListe.Tables.Add(table);
                    // A blank row is inserted only before the second and later blocks, so the
                    // combined table does not start with an empty line.
                    if (einstrahlListe.Rows.Count > 0)
                    {
                        einstrahlListe.Rows.Add(einstrahlListe.NewRow());
                    }
                    einstrahlListe.AddHeaderRow(header);
                    FillResultTable(einstrahlListe, energieListe[i]);
                }
                DataGrid.Tables.Add(einstrahlListe);
            }

            // The interconnection is fetched once and walked by both loops below. The order of
            // that walk is what ties each sub-table to its data block.
            List<PvSystem> verschaltung = QuareTix.PV.Main.Model.Simulation.VerschaltungsGetter.GetVerschaltung();

            if (energieListeVerschaltung.Count > 2)
            {
                ResultsGroup.ResultsTable verschaltungsListe = CreateGridGeneral();
                verschaltungsListe.TableName = Properties.Resources.RS_Verschaltung;
                // index counts the trackers that produced a block. Block index+1 is read, so there
                // must be one block after the summary for every matched tracker, in walk order;
                // otherwise the list index throws.
                int index = 0;
                //alle PV-Systeme
                // 1. alle pvSysteme durchgehen
                foreach (PvSystem pvSystem in verschaltung)
                {
                    //2. alle WR im PV-System durchgehen
                    foreach (WrObj wrObj in pvSystem)
                    {
                        //alle MPP-Tracker im WR durchgehen
                        foreach (MPPTracker mppTracker in wrObj.MppListe)
                        {
                            // Free trackers produce no block and do not advance index.
                            if (mppTracker.IsFree)
                            {
                                continue;
                            }
                            //alle Modulflächen im PV-System durchgehen
                            foreach (Guid guid in pvSystem.ConnectedModulAreaIDs)
                            {
                                ModuleArea modulfeld =  ModelClass.Instance.PVModule.GetModulfeld(guid);
                                // Only the area wired to this tracker produces a block. The loop
                                // over all area IDs of the PV system exists to find that one
                                // match.
                                if (mppTracker.ModuleAreaID.Equals(guid))
                                {
                                    // The table title takes the form "area name; MPP text: count
                                    // mal inverter name".
                                    StringBuilder sb = new StringBuilder("");
                                    sb.Append(modulfeld.ModulflaechenName + "; ");
                                    sb.Append(mppTracker.GetMPPText() + ": ");
                                    sb.Append(wrObj.Haeufigkeit
                                    + " " + Properties.Resources.RS_mal
                                    + " " + wrObj.Inverter.Name + ", ");
                                    // Removes the last two characters. That drops the trailing
                                    // ", " that was appended.
                                    sb.Remove(sb.Length - 2,2);
                                    // The same title names both the separate sub-table and the
                                    // header row of its block in the combined interconnection
                                    // table.
                                    ResultsGroup.ResultsTable table = CreateGridGeneral();
                                    table.TableName = sb.ToString();
                                    FillResultTable(table, energieListeVerschaltung[index + 1]);
                                    verschaltungsListe.Tables.Add(table);
                                    if (verschaltungsListe.Rows.Count > 0)
                                    {
                                        verschaltungsListe.Rows.Add(verschaltungsListe.NewRow());
                                    }

                                    verschaltungsListe.AddHeaderRow(sb.ToString());
                                    FillResultTable(verschaltungsListe, energieListeVerschaltung[index + 1]);
                                    index++;
                                }
                            }
                        }
                    }
                }
                DataGrid.Tables.Add(verschaltungsListe);
            }

            if (energieListeWechselrichter.Count > 2)
            {
                ResultsGroup.ResultsTable wechselrichterListe = CreateGridGeneral();
                wechselrichterListe.TableName = Properties.Resources.RS_Wechselrichter;
                int index = 0;
                // One block per inverter entry across all PV systems, in the same order as the
                // interconnection walk. Unlike the tracker loop, there is no skip here, so every
                // entry advances index.
                foreach (PvSystem ps in verschaltung)
                {
                    foreach (WrObj wrObj in ps)
                    {
                        {
                            ResultsGroup.ResultsTable table = CreateGridGeneral();
                            // The title takes the form "count mal inverter name", for example "2
                            // mal" followed by the inverter name.
                            string name = wrObj.Haeufigkeit
                                + " " + Properties.Resources.RS_mal
                                + " " + wrObj.Inverter.Name;
                            table.TableName = name;
                            FillResultTable(table, energieListeWechselrichter[index + 1]);
                            wechselrichterListe.Tables.Add(table);
                            if (wechselrichterListe.Rows.Count > 0)
                            {
                                wechselrichterListe.Rows.Add(wechselrichterListe.NewRow());
                            }
                            wechselrichterListe.AddHeaderRow(table.TableName);
                            FillResultTable(wechselrichterListe, energieListeWechselrichter[index + 1]);
                            index++;
                        }
                    }
                }
                DataGrid.Tables.Add(wechselrichterListe);
            }
            return DataGrid;
        }

        /// <summary>
        /// Copies string rows into the grid. A row whose first cell is non-empty and whose fourth
        /// cell is empty becomes a header, such as a title followed by three empty cells. Every row
        /// needs at least four elements. Each string[] is read as object[] through array
        /// covariance.
        /// </summary>
        private static void FillResultTable(ResultsGroup.ResultsTable DataGrid, List<string[]> table)
        {
            foreach (object[] row in table)
            {
                if (!row[0].Equals(string.Empty) && row[3].Equals(string.Empty))
                {
                    DataGrid.AddHeaderRow(row);
                }
                else
                {
                    DataGrid.Rows.Add(row);
                }
            }
        }

        /// <summary>
        /// The cumulative cash-flow diagram is always added; the electricity-cost diagram is added
        /// only under the condition below.
        /// </summary>
        protected List<Diagramm> CreateDiagrammeEconomy()
        {
            List<Diagramm> diagramme = new List<Diagramm>();
            DataTable sendCashFlow = this.GetDataTableForSendeCashFlow();

            // The header carries the currency symbol of the current culture.
            string header = Properties.Resources.RS_Barwerte + " in " + NumberFormatInfo.CurrentInfo.CurrencySymbol;

            string unit = Properties.Resources.RS_JahreOhneKlammern;
            Diagramm barwerte = new Diagramm(sendCashFlow, Properties.Resources.RS_KumulierterCashflow, header, unit) { IsPartOfReport = true };
            diagramme.Add(barwerte);

            // The cost diagram needs PV economy with consumption and a non-empty list of yearly
            // costs before the system.
            if (this.pvsolEconomyWithConsumptionIsSelected()
             && ModelClass.Instance.EconomyModel.JaehrlicheStromKostenVorher.Count > 0)
            {
                EconomyModel economyModel = ModelClass.Instance.EconomyModel;
                List<double> electricityCostsAfter = new List<double>();
                int i = 0;
                // The cost after the system for a year is that year's cost before minus that
                // year's savings. For example, 900 before and 350 saved gives 550. The list of
                // costs before must have at least as many entries as the list of savings.
                foreach (double einsparung in economyModel.JaehrlicheEinsparungen)
                {
                    electricityCostsAfter.Add(economyModel.JaehrlicheStromKostenVorher[i] - einsparung);
                    i++;
                }

                CreateStromkostenDiagram(diagramme,
                                        economyModel.JaehrlicheStromKostenVorher,
                                        electricityCostsAfter);
            }
            return diagramme;
        }

        /// <summary>
        /// Builds a table with one column per year, named "1" to "n", and two rows: costs before
        /// and costs after. The after list must have at least as many entries as the before list.
        /// </summary>
        private void CreateStromkostenDiagram(List<Diagramm> diagramme,
                                                List<double> electricityCostsBefore,
                                                List<double> electricityCostsAfter)
        {
            DataTable electricityCostsEachYear = new DataTable();

            electricityCostsEachYear.Rows.Clear();
            electricityCostsEachYear.Columns.Clear();
            for (int i = 0; i < electricityCostsBefore.Count; i++)
            {
                electricityCostsEachYear.Columns.Add((i + 1).ToString(), typeof(double));
            }

            int yearCnt = electricityCostsBefore.Count;
            object[] electricityCostsBeforeRow = new object[yearCnt];
            object[] electricityCostsAfterRow = new object[yearCnt];
            for (int i = 0; i < yearCnt; i++)
            {
                electricityCostsBeforeRow[i] = electricityCostsBefore[i];
                electricityCostsAfterRow[i] = electricityCostsAfter[i];
            }

            // The table has no primary key, so each LoadDataRow call appends a new row; false
            // leaves the row changes unaccepted. The before row comes first, matching the first
            // legend entry.
            electricityCostsEachYear.LoadDataRow(electricityCostsBeforeRow, false);
            electricityCostsEachYear.LoadDataRow(electricityCostsAfterRow, false);

            string unit = Properties.Resources.RS_JahreOhneKlammern;

            string header = Properties.Resources.RS_JaehrlicheStromkosten + " in "
                                + NumberFormatInfo.CurrentInfo.CurrencySymbol;
            List<string> legende = new List<string>()
                                        {
                                            Properties.Resources.RS_BeforeSolarSystem,
                                            Properties.Resources.RS_AfterSolarSystem
                                        };
            // The price change factor is inserted into the title resource through string.Format.
            string title = string.Format(Properties.Resources.RS_Stromkostenentwicklung,
                                        eco.StrompreisaenderungsFaktor.Wert);
            Diagramm startingWith = new Diagramm(electricityCostsEachYear,
                                        title, header, unit)
            {
                ChartType = ChartType.LineChart,
                Legende = legende,
                IsPartOfReport = true
            };
            diagramme.Add(startingWith);

        }
        /// <summary>
        /// The main economy grid comes back through the out parameter, and the cash-flow tables
        /// come back as the group's sub-tables.
        /// </summary>
        protected void CreateEconomyGroup()
        {
            ResultsGroup.ResultsTable dataGridEconomy;

            List<ResultsGroup.ResultsTable> dataGridCashflowList = CreateGridCashflowList(out dataGridEconomy);

            List<Diagramm> diagrammeEconomy = this.CreateDiagrammeEconomy();

            ResultsGroup economyGroup = new ResultsGroup(Properties.Resources.RS_Wirtschaftlichkeit, dataGridEconomy, diagrammeEconomy, dataGridCashflowList);
            this.ResultsTree.Add(economyGroup);
        }

        /// <summary>
        /// The section order here is the order of the sections in the economy grid: key data, key
        /// figures, payments, then income.
        /// </summary>
        private List<ResultsGroup.ResultsTable> CreateGridCashflowList(out ResultsGroup.ResultsTable DataGridWirtschaftlichkeit)
        {
            DataGridWirtschaftlichkeit = CreateGridEconomy();

            DataGridWirtschaftlichkeit.TableName = Properties.Resources.RS_Anlagendaten;


            AddEconomyKeyData(ref DataGridWirtschaftlichkeit);
            AddEconomyResults(ref DataGridWirtschaftlichkeit);

            AddEconomyPaymentsOverview(ref DataGridWirtschaftlichkeit);
            AddEconomyIncomeOverview(ref DataGridWirtschaftlichkeit);

            List<ResultsGroup.ResultsTable> dataGridCashflowList = new List<ResultsGroup.ResultsTable>();
            // Each block of the split cash-flow table shows five year columns next to the label
            // column.
            int maxColumns = 5;
            dataGridCashflowList.Add(this.CreatePartedDataGrid(this.CreateGridCashflow(), maxColumns));

            return dataGridCashflowList;
        }
        /// <summary>
        /// Wraps a wide table into stacked blocks of columnsPerPiece value columns, repeating the
        /// label column in each block. Blocks are separated by one blank row, and a footer note
        /// closes the table. With no source columns, pieces come out as 0 and only the blank row
        /// and footer are added.
        /// </summary>
        private ResultsGroup.ResultsTable CreatePartedDataGrid(ResultsGroup.ResultsTable dataGridCashflow, int columnsPerPiece)
        {
            ResultsGroup.ResultsTable partedDataGrid = new ResultsGroup.ResultsTable(dataGridCashflow.TableName);

            // The label column gets weight 20 and each value column gets 10, so a full block has
            // weights 20,10,10,10,10,10.
            partedDataGrid.Columns.Add();
            partedDataGrid.FillWeights.Add(20);

            for (int i = 1; i < columnsPerPiece + 1; i++)
            {
                partedDataGrid.AddNumericColumn("", typeof(string));
                partedDataGrid.FillWeights.Add(10);
            }

            // The label column is excluded from the count. For example, 21 source columns (label
            // plus 20 years) with five per piece give ceil(20/5) = 4 pieces.
            int numberOfPieces = (int)Math.Ceiling(((double)dataGridCashflow.Columns.Count - 1) / columnsPerPiece);
            // Each block has as many rows as the source, with one separator between blocks and
            // none after the last. With 4 pieces and 4 source rows that is 4*4+3 = 19 rows.
            int numberOfRows = numberOfPieces * dataGridCashflow.Rows.Count + (numberOfPieces - 1);

            for (int i = 0; i < numberOfRows; i++)
            {
                // The first row of each block (positions 0, R+1, 2(R+1)… for R source rows) is
                // added as a header row, matching the year-header row that starts the cash-flow
                // source. The separator rows fall in between as plain rows.
                if (i % (dataGridCashflow.Rows.Count + 1) == 0)
                {
                    partedDataGrid.AddHeaderRow();
                }
                else
                {
                    partedDataGrid.Rows.Add();
                }
            }
            // Copies every source label into the same row position of every block.
            for (int row = 0; row < dataGridCashflow.Rows.Count; row++)
            {
                string cashflowDesignation = dataGridCashflow.Rows[row][0].ToString();

                for (int i = 0; i < numberOfPieces; i++)
                {
                    // For example, with 4 source rows, row 2 of block 1 lands at 2 + 1*5 = 7.
                    int indexPartedDG = row + i * (1 + dataGridCashflow.Rows.Count);
                    partedDataGrid.Rows[indexPartedDG][0] = cashflowDesignation;
                }

            }

            for (int col = 1; col < dataGridCashflow.Columns.Count; col++)
            {
                for (int row = 0; row < dataGridCashflow.Rows.Count; row++)
                {
                    // A source column is mapped to a block and a position inside it. Column 7 with
                    // five per piece gives block 1, position 2. Column 5 gives block 0, position
                    // 5.
                    int col_mod = 1 + (col - 1) % columnsPerPiece;
                    int piece = (col - 1) / columnsPerPiece;
                    int partedRow = row + piece * (1 + dataGridCashflow.Rows.Count);

                    partedDataGrid.Rows[partedRow][col_mod] = dataGridCashflow.Rows[row][col];
                }
            }
            // A blank row separates the data from the footer. In the footer text, literal "\n"
            // sequences are replaced with real line breaks.
            partedDataGrid.Rows.Add();
            partedDataGrid.AddFooterRow(Properties.Resources.RS_HinweisDegradationUndPreissteigerungsraten.Replace("\\n", System.Environment.NewLine));
            return partedDataGrid;
        }

        /// <summary>
        /// With no positions, the table is returned with only its title and no columns. The split
        /// step turns that into a footer-only table.
        /// </summary>
        private ResultsGroup.ResultsTable CreateGridCashflow()
        {
            ResultsGroup.ResultsTable dataGridCashflow = new ResultsGroup.ResultsTable(Properties.Resources.RS_CashFlowTabelle);
            if (eco.CashFlowTable.Positionsliste.Count == 0)
            {
                return dataGridCashflow;
            }

            // Cash-flow cells are signed by parsing them as currency in the current culture, so
            // formatted amounts with currency symbols still classify. Any text that does not parse
            // counts as 0.
            dataGridCashflow.GetPositiveNegative = delegate(string a)
            {
                decimal b;
                if (decimal.TryParse(a, NumberStyles.Currency, CultureInfo.CurrentCulture, out b))
                {
                    if (b > 0)
                        return 1;
                    else if (b < 0)
                        return -1;
                    else
                        return 0;
                }
                else
                    return 0;
            };

            // The number of year columns comes from the first position, so later positions must
            // not have more values than it.
            dataGridCashflow.Columns.Add(string.Empty);

            for (int i = 1; i <= eco.CashFlowTable.Positionsliste[0].Count; i++)
            {
                dataGridCashflow.AddNumericColumn(Properties.Resources.RS_Jahr + " " + i,
                                                    typeof(String));
            }

            // Cell 0 of the year header row stays unset; cells 1 to n hold the year labels that
            // the split step turns into per-block headers.
            DataRow row = dataGridCashflow.NewRow();

            for (int i = 1; i <= eco.CashFlowTable.Positionsliste[0].Count; i++)
            {
                row[i] = Properties.Resources.RS_Jahr + " " + i;
            }
            dataGridCashflow.AddHeaderRow(row);

            // Rows come in this order: every position, the annual total, the cumulative cash flow,
            // then the row including credit when there is borrowed capital.
            foreach (Position position in eco.CashFlowTable.Positionsliste)
            {
                AddRowToGrid(dataGridCashflow, position);
            }
            AddRowToGrid(dataGridCashflow, this.eco.CashFlowTable.TotalAnnualCashFlow);

            // The cumulative cash flow is built by hand and added through AddHeaderRow instead of
            // AddRowToGrid.
            DataRow cumulativeCashflow = dataGridCashflow.NewRow();
            cumulativeCashflow[0] = this.eco.CashFlowTable.CumulativeCashFlow.BeschreibenderText;
            for (int i = 1; i <= this.eco.CashFlowTable.CumulativeCashFlow.Count; i++)
            {
                cumulativeCashflow[i] = this.eco.CashFlowTable.CumulativeCashFlow[i - 1];
            }
            dataGridCashflow.AddHeaderRow(cumulativeCashflow);

            // The row including credit is added only when the economy model reports borrowed
            // capital.
            if (ModelClass.Instance.EconomyModel.HatFremdkapital)
                AddRowToGrid(dataGridCashflow, this.eco.CashFlowTable.CumulativeCashFlowIncludingCredit);

            return dataGridCashflow;

        }

        /// <summary>
        /// Puts the description in column 0 and value k in column k+1. A position with more values
        /// than the table has year columns throws.
        /// </summary>
        private static void AddRowToGrid(ResultsGroup.ResultsTable dataGridCashflow, Position position)
        {
            DataRow gridRow = dataGridCashflow.Rows.Add();
            gridRow[0] = position.BeschreibenderText;
            for (int col = 1; col <= position.Count; col++)
            {
                gridRow[col] = position[col - 1];
            }
        }

        /// <summary>
        /// Three columns for label, value and unit, with weights 40/20/10. The economy section
        /// methods add rows of three cells to match.
        /// </summary>
        private ResultsGroup.ResultsTable CreateGridEconomy()
        {
            ResultsGroup.ResultsTable DataGrid = new ResultsGroup.ResultsTable();
            DataGrid.Columns.Add(Properties.Resources.RS_SCHRITT1);
            DataGrid.AddNumericColumn(Properties.Resources.RS_SCHRITT2, typeof(String));
            DataGrid.Columns.Add(Properties.Resources.RS_SCHRITT3);
            DataGrid.FillWeights.Add(40);
            DataGrid.FillWeights.Add(20);
            DataGrid.FillWeights.Add(10);
            return DataGrid;
        }

        /// <summary>
        /// Adds a financing section with a header and one row per credit, then a blank three-cell
        /// row.
        /// </summary>
        protected void AddEconomyCredits(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow credits = dataGrid.NewRow();
            // The chained assignment makes header the resource string, and that string is what
            // AddHeaderRow receives.
            object header = credits[0] = Properties.Resources.RS_Finanzierung;
            dataGrid.AddHeaderRow(header);

            for (int i = 0; i < eco.Kredite.Count; i++)
            {
                dataGrid.Rows.Add(eco.Kredite[i].Wert,
                                  eco.Kredite[i].Unit,
                                  string.Empty);
            }
            dataGrid.Rows.Add(space);
        }

        /// <summary>
        /// Adds the cost section: the net investment, investment values with their units, and
        /// subsidies when present.
        /// </summary>
        protected void CreateGridEconomyInvestments(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow cost = dataGrid.NewRow();
            object header = cost[0] = Properties.Resources.RS_Kostenbilanz;
            dataGrid.AddHeaderRow(header);
            dataGrid.AddRow(Properties.Resources.RS_Investitionen, eco.NettoInvestitionskosten.Wert, string.Empty);
            dataGrid.AddRow(Properties.Resources.RS_Investitionen, eco.InvestitionskostenProJahr.Wert, eco.InvestitionskostenProJahr.Unit);
            dataGrid.AddRow(Properties.Resources.RS_Investitionen, eco.InvestitionskostenProKWp.Wert, eco.InvestitionskostenProKWp.Unit);
            // The subsidies row appears only when the model's subsidy sum is positive.
            if (ModelClass.Instance.EconomyModel.Foerderungen.Summe > 0)
            {
                dataGrid.AddRow(Properties.Resources.RS_Foerderungen, eco.Foerderungen.Wert, eco.Foerderungen.Unit);
            }
            dataGrid.Rows.Add(space);
        }

        /// <summary>
        /// Adds the key-data section. Degraded first-year feed-in is shown with no decimals, and
        /// generator power is rounded to one decimal with a kWp unit.
        /// </summary>
        protected void AddEconomyKeyData(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow keydata = dataGrid.NewRow();
            object header = keydata[0] = Properties.Resources.RS_Anlagendaten;
            dataGrid.AddHeaderRow(header);
            dataGrid.AddRow(Properties.Resources.RS_DegradierteNetzeinspeisungImErstenJahr, ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.NetzeinspeisungDegradiert.ValueInCurrentUnitSystem(0), ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.NetzeinspeisungDegradiert.UnitNamePerYearInCurrentUnitSystem);
            dataGrid.AddRow(Properties.Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GesamtGeneratorleistung.Round(1).ToString(), Properties.Resources.RS_kWp);
            dataGrid.AddRow(Properties.Resources.RS_InbetriebnahmederAnlage, eco.InbetriebnahmeDerAnlage.Wert, string.Empty);
            dataGrid.AddRow(Properties.Resources.RS_Betrachtungszeitraum, eco.Betrachtungszeitraum.Wert, eco.Betrachtungszeitraum.Unit);

            dataGrid.Rows.Add(space);
        }

        /// <summary>
        /// Adds the payments overview from the wrapper's values, ending with a blank row. Unlike
        /// the cost section, the subsidies row is not conditional here.
        /// </summary>
        protected void AddEconomyPaymentsOverview(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow moneyOverview = dataGrid.NewRow();
            object header = moneyOverview[0] = Properties.Resources.RS_Zahlungsuebersicht;
            dataGrid.AddHeaderRow(header);
            dataGrid.AddRow(Properties.Resources.RS_GesamteInvestitionskosten, eco.InvestitionskostenProJahr.Wert, eco.InvestitionskostenProJahr.Unit);
            dataGrid.AddRow(Properties.Resources.RS_GesamteInvestitionskosten, eco.InvestitionskostenProKWp.Wert, eco.InvestitionskostenProKWp.Unit);
            dataGrid.AddRow(Properties.Resources.RS_Foerderungen, eco.Foerderungen.Wert, eco.Foerderungen.Unit);
            dataGrid.AddRow(Properties.Resources.RS_Einmalzahlungen, eco.Einmalzahlungen.Wert, eco.Einmalzahlungen.Unit);
            dataGrid.AddRow(Properties.Resources.RS_JaehrlicheKosten, eco.SummeJaehrlicheKosten.Wert, eco.SummeJaehrlicheKosten.Unit);
            dataGrid.AddRow(Properties.Resources.RS_SonstigeErlöseEinsparungen, eco.SummeSonstigeErlöseEinsparungen.Wert, eco.SummeSonstigeErlöseEinsparungen.Unit);
            dataGrid.Rows.Add(space);
        }

        /// <summary>
        /// Adds the income section: first-year remuneration, savings when there is consumption, one
        /// block per tariff that has results, then direct marketing.
        /// </summary>
        protected void AddEconomyIncomeOverview(ref ResultsGroup.ResultsTable dataGrid)
        {
            // Four spaces indent the sub-rows of each tariff and also fill the value cell of the
            // tariff title row.
            string margin = "    ";
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };
            DataRow incomes = dataGrid.NewRow();
            object header = incomes[0] = Properties.Resources.RS_VerguetungUndErsparnisse;
            dataGrid.AddHeaderRow(header);
            dataGrid.AddRow(Properties.Resources.RS_GesamtverguetungImErstenJahr, eco.EinspeiseverguetungImErstenJahr.Wert, eco.EinspeiseverguetungImErstenJahr.Unit);
            if (ModelClass.Instance.SystemData.HasConsumption)
            {
                dataGrid.AddRow(Properties.Resources.RS_ErsparnisseEmErstenJahr, eco.EinsparungAnStromkosten.Wert, eco.EinsparungAnStromkosten.Unit);
            }

            // The tariff index i also reads the model's specific remuneration lists, so those
            // lists must follow the same order and length as the tariff list.
            for (int i = 0; i < ModelClass.Instance.ProductionTariffList.ProductionTariffModels.Count; i++)
            {
                ProductionTariffModel tariff = ModelClass.Instance.ProductionTariffList.ProductionTariffModels[i];
                // A tariff is skipped when it has no results or when its feed-in, consumption and
                // generation totals are all zero.
                if (tariff.Results == null || (tariff.Results.FeedIn.Total == 0
                    && tariff.Results.Consumption.Total == 0
                    && tariff.Results.Generation.Total == 0))
                {
                    continue;
                }
                dataGrid.Rows.Add(space);
                dataGrid.AddRow(tariff.FullName, margin, string.Empty);
                // The validity period is split across two cells: "from - " in the value column and
                // the end date in the unit column.
                dataGrid.AddRow(margin + Properties.Resources.RS_Gueltigkeit,
                                tariff.InUseFrom.ToShortDateString() + " - ",
                                tariff.InUseUntil.ToShortDateString());
                // The feed-in rows appear only when the tariff has feed-in range values and a
                // non-zero first-year payout. The price change row is added only when its factor
                // is non-zero.
                if (tariff.FeedInTariff.RangeValues.Count > 0 && tariff.Results.FeedIn.FirstYearWithPayout != 0)
                {
                    string first_year_remuneation = string.Format("{0}", tariff.Results.FeedIn.FirstYearWithPayout.Round(2));
                    string current_spec_remunation = string.Format("{0}", ModelClass.Instance.EconomyModel.SpezifischeEinspeiseverguetung[i].Round(4));
                    dataGrid.AddRow(margin + Properties.Resources.RS_SpezifischeEinspeiseverguetung,
                        current_spec_remunation,
                        eco.SpezifischeEinspeiseverguetung.Unit);
                    dataGrid.AddRow(margin + Properties.Resources.RS_Einspeiseverguetung,
                                first_year_remuneation,
                                eco.JaehrlicheEinspeiseverguetung.Unit);
                    if (ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung != 0)
                    {
                        dataGrid.AddRow(margin + Properties.Resources.RS_PreisaenderungsfaktorEinspeisevergütung,
                                    eco.PreisaenderungsFaktorEinspeiseverguetung.Wert,
                                    eco.PreisaenderungsFaktorEinspeiseverguetung.Unit);
                    }
                }
                if (tariff.ConsumptionTariff.RangeValues.Count > 0 && tariff.Results.Consumption.FirstYearWithPayout != 0)
                {
                    string consumeString;
                    string consumeSpecString;
                    string consumePreisString;
                    double consumeWithoutDot;
                    // A negative first-year payout is shown with the levy labels and its sign
                    // flipped, so the table shows a positive amount. For example, -120.456 becomes
                    // 120.46.
                    if (tariff.Results.Consumption.FirstYearWithPayout < 0)
                    {
                        consumeSpecString = Properties.Resources.RS_SpezifischeEigenverbrauchsabgabe;
                        consumeString = Properties.Resources.RS_Eigenverbrauchsabgabe;
                        consumePreisString = Properties.Resources.RS_PreisaenderungsfaktorEigenverbrauchsabgabe;
                        consumeWithoutDot = -1 * tariff.Results.Consumption.FirstYearWithPayout.Round(2);
                    }
                    else
                    {
                        consumeSpecString = Properties.Resources.RS_SpezifischeEigenverbrauchsverguetung;
                        consumeString = Properties.Resources.RS_Eigenverbrauchsverguetung;
                        consumePreisString = Properties.Resources.RS_PreisaenderungsfaktorEigenverbrauchsverguetung;
                        consumeWithoutDot = tariff.Results.Consumption.FirstYearWithPayout.Round(2);
                    }
                    string consume = string.Format("{0}", consumeWithoutDot);
                    string consumeSpec = string.Format("{0}", ModelClass.Instance.EconomyModel.SpezifischeEigenverbrauchsverguetung[i].Round(4));
                    dataGrid.AddRow(margin + consumeSpecString,
                                    consumeSpec,
                                    eco.SpezifischeEigenverbrauchsverguetung.Unit);
                    dataGrid.AddRow(margin + consumeString,
                                    consume,
                                    eco.JaehrlicheEigenverbrauchsverguetung.Unit);
                    if (ModelClass.Instance.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung != 0)
                    {
                        dataGrid.AddRow(margin + consumePreisString,
                            eco.PreisaenderungsFaktorEigenverbrauchsverguetung.Wert,
                            eco.PreisaenderungsFaktorEigenverbrauchsverguetung.Unit);
                    }
                }
                // The generation rows follow the same rule as the feed-in rows: range values must
                // exist, and the first-year payout must not be zero.
                if (tariff.GenerationTariff.RangeValues.Count > 0 && tariff.Results.Generation.FirstYearWithPayout != 0)
                {
                    string generation = string.Format("{0}", tariff.Results.Generation.FirstYearWithPayout.Round(2));
                    string generationSpec = string.Format("{0}", ModelClass.Instance.EconomyModel.SpezifischeErzeugungssverguetung[i].Round(4));

                    dataGrid.AddRow(margin + Properties.Resources.RS_SpezifischeGrundverguetung,
                                generationSpec,
                                eco.SpezifischeErzeugungssverguetung.Unit);
                    dataGrid.AddRow(margin + Properties.Resources.RS_Grundverguetung,
                            generation,
                                eco.JaehrlicheErzeugungsverguetung.Unit);
                    if (ModelClass.Instance.EconomyModel.PreisaenderungsFaktorGrundverguetung != 0)
                    {
                        dataGrid.AddRow(margin + Properties.Resources.RS_PreisaenderungsfaktorGrundverguetung,
                                    eco.PreisaenderungsFaktorGrundverguetung.Wert,
                                    eco.PreisaenderungsFaktorGrundverguetung.Unit);
                    }
                }
            }
            // The direct-marketing block appears only when its yearly remuneration is positive.
            if (ModelClass.Instance.EconomyModel.JaehrlicheVerguetungAusDirektvermarktung > 0)
            {
                dataGrid.Rows.Add(space);
                dataGrid.AddRow(Properties.Resources.RS_VerguetungDurchDirektvermarktung, margin, string.Empty);
                dataGrid.AddRow(margin + Properties.Resources.RS_PreisfuerDirektvermarktetenStrom,
                    eco.SolarElectricityMarketPrice.Wert,
                    eco.SolarElectricityMarketPrice.Unit);
                dataGrid.AddRow(margin + Properties.Resources.RS_JaehrlicheVerguetungAusDirektvermarktung,
                    eco.JaehrlicheVerguetungAusDirektvermarktung.Wert,
                    eco.JaehrlicheVerguetungAusDirektvermarktung.Unit);
            }
            dataGrid.Rows.Add(space);
        }
        /// <summary>
        /// Adds the key economic figures: the return rate (under the same credit-share rule as
        /// ShowResults), the cumulative cash flow and the payback row.
        /// </summary>
        protected void AddEconomyResults(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow results = dataGrid.NewRow();
            object header = results[0] = Properties.Resources.RS_WirtschaftlicheKenngroessen;
            dataGrid.AddHeaderRow(header);
            string EigenBzwGesmainkapital = eco.HatFremdkapital ? Properties.Resources.RS_Eigenkapitalrendite : Properties.Resources.RS_Gesamtkapitalrendite;

            double cradit = ModelClass.Instance.EconomyModel.GetFremdkapitalAnteil(ModelClass.Instance.PVModule.GesamtGeneratorleistung);
            if (cradit < 1)
            {
                dataGrid.AddRow(EigenBzwGesmainkapital, eco.Eigenkapitalrendite.Wert, eco.Eigenkapitalrendite.Unit);
            }

            dataGrid.AddRow(Properties.Resources.RS_KumulierterCashflow, eco.KumulierterCashFlow.Wert, eco.KumulierterCashFlow.Unit);
            // The payback row's label switches when the wrapper's
            // isKreditlaufzeitLaengerAlsAmortisationsdauer flag is set; the value is
            // Amortisationsdauer either way.
            string amortisationsdauer = eco.isKreditlaufzeitLaengerAlsAmortisationsdauer ? Properties.Resources.RS_MindestlaufzeitDerAnlage : Properties.Resources.RS_Amortisationsdauer;
            dataGrid.AddRow(amortisationsdauer, eco.Amortisationsdauer.Wert, eco.Amortisationsdauer.Unit);
            dataGrid.Rows.Add(space);
        }
        /// <summary>
        /// Adds a section with the yearly electricity cost savings, the purchase price and the
        /// price change factor, ending with a blank row.
        /// </summary>
        protected void AddEconomySavings(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow selfConsumption = dataGrid.NewRow();
            object header = selfConsumption[0] = Properties.Resources.RS_Eigenverbrauch;
            dataGrid.AddHeaderRow(header);
            dataGrid.AddRow(Properties.Resources.RS_JaehrlicheEinsparunganStromkosten, eco.EinsparungAnStromkosten.Wert, eco.EinsparungAnStromkosten.Unit);
            dataGrid.AddRow(Properties.Resources.RS_Strombezugspreis, eco.Strombezugspreis.Wert, eco.Strombezugspreis.Unit);
            dataGrid.AddRow(Properties.Resources.RS_PreisaenderungsfaktorArbeitspreis, eco.StrompreisaenderungsFaktor.Wert, eco.StrompreisaenderungsFaktor.Unit);
            dataGrid.Rows.Add(space);
        }
        /// <summary>
        /// Adds the tax and depreciation rows under a header, ending with a blank row.
        /// </summary>
        protected void AddEconomyTaxes(ref ResultsGroup.ResultsTable dataGrid)
        {
            object[] space = new object[] { string.Empty, string.Empty, string.Empty };

            DataRow selfConsumption = dataGrid.NewRow();
            object header = selfConsumption[0] = Properties.Resources.RS_Eigenverbrauch;
            dataGrid.AddHeaderRow(header);
            dataGrid.AddRow(Properties.Resources.RS_Steuersatz1, eco.Steuersatz1.Wert, eco.Steuersatz1.Unit);
            dataGrid.AddRow(Properties.Resources.RS_Abschreibungsdauer, eco.Abschreibungsdauer.Wert, eco.Abschreibungsdauer.Unit);
            dataGrid.AddRow(Properties.Resources.RS_ArtDerAbschreibung, eco.Abschreibungsart.Wert, string.Empty);
            dataGrid.AddRow(Properties.Resources.RS_Abschreibungsrate, eco.Abschreibungsrate.Wert, eco.Abschreibungsrate.Unit);
            dataGrid.Rows.Add(space);
        }

        /// <summary>
        /// Fills the wrapper from the economy model's results only when PV economy is selected;
        /// otherwise an empty wrapper is returned. The wrapper MapData returns replaces the one
        /// passed to the mapping.
        /// </summary>
        public override EconomyWrapper MappingOfEconomy()
        {
            EconomyWrapper v;
            if (pvsolEconomyIsSelected())
            {
                v = new EconomyWrapper();
                EconomyPVSOL.EconomyMapping economy = new EconomyPVSOL.EconomyMapping(v,
                    ModelClass.Instance.EconomyModel.Results);
                v = economy.MapData(ModelClass.Instance);
            }
            else
                v = new EconomyWrapper();
            return v;
        }

        /// <summary>
        /// Builds one row with one column per cash-flow value, named "1" to "n". For an empty
        /// sequence, the table has no columns and one empty row.
        /// </summary>
        private DataTable GetDataTableForSendeCashFlow()
        {
            DataTable dataTable = new DataTable();

            dataTable.Rows.Clear();
            dataTable.Columns.Clear();

            //adding the data
            object[] dataRow = new object[eco.CashFlowZahlungsfolge.Count];
            int i = 0;
            foreach (double barwert in eco.CashFlowZahlungsfolge)
            {
                dataTable.Columns.Add((i + 1).ToString(), typeof(double));
                dataRow[i] = barwert;
                i++;
            }
            dataTable.Rows.Add(dataRow);
            return dataTable;
        }

        /// <summary>
        /// Rebuilds the list of selectable graph series. Each key is a label with the yearly value
        /// in brackets, and each value is the series itself.
        /// </summary>
        public void CreateCustomGraphStringList()
        {
            CustomGraphStringList = new List<KeyValuePair<string, SimulationResult>>();

            CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                        string.Format("{0} ({1})",
                            Properties.Resources.RS_EinstrahlungHor,
                            ModelClass.Instance.Result.SimulationResults.ResultsMeteo.EinstrahlungHor.ValueAndUnitInCurrentUnitSystemPerYear(1)
                        ),
                        ModelClass.Instance.Result.SimulationResults.ResultsMeteo.EinstrahlungHor)
                        );
            CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                        string.Format("{0} ({1})",
                            Properties.Resources.RS_Außentemperatur,
                            ModelClass.Instance.Result.SimulationResults.ResultsMeteo.Aussentemperatur.ValueAndUnitInCurrentUnitSystemPerYear(1)
                        ),
                        ModelClass.Instance.Result.SimulationResults.ResultsMeteo.Aussentemperatur)
                        );
            // Area names are matched to module results by position, so the results must follow the
            // order of Modulfelder, with no more results than areas.
            ModuleAreaList modulflaechen = ModelClass.Instance.PVModule.Modulfelder;
            List<String> modulflaechenNames = modulflaechen.Select(e => e.ModulflaechenName).ToList();

            int modulflaechenIndex = 0;
            foreach (PVModuleResult PVMResult in ModelClass.Instance.Result.SimulationResults.ResultsPVModule)
            {
                CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                    string.Format("{0} {1} ({2})",
                            Properties.Resources.RS_EinstrahlungGeneigt,
                            modulflaechenNames[modulflaechenIndex],
                            PVMResult.EinstrahlungGeneigt.ValueAndUnitInCurrentUnitSystemPerYear(1)
                        ),
                        PVMResult.EinstrahlungGeneigt)
                        );
                CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                    string.Format("{0} {1} ({2})",
                            Properties.Resources.RS_EinstrahlungGeneigtOhne,
                            modulflaechenNames[modulflaechenIndex],
                            PVMResult.EinstrahlungGeneigtOhneVerschattungUndReflexion.ValueAndUnitInCurrentUnitSystemPerYear(1)
                        ),
                        PVMResult.EinstrahlungGeneigtOhneVerschattungUndReflexion)
                        );
                CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                                        string.Format("{0} {1} ({2})",
                                            Properties.Resources.RS_Modultemperatur,
                                            modulflaechenNames[modulflaechenIndex],
                                            PVMResult.Modultemperatur.ValueAndUnitInCurrentUnitSystemPerYear(1)
                                        ),
                                        PVMResult.Modultemperatur)
                                        );

                modulflaechenIndex++;
            }
            // Inverter series are labelled by their zero-based position in the results, not by
            // inverter name.
            int wrObjIndex = 0;
            foreach (InverterResult IResult in ModelClass.Instance.Result.SimulationResults.InverterResults)
            {
                CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                            string.Format("{0} {1} ({2})",
                            Properties.Resources.RS_PVGeneratorEnergie,
                            wrObjIndex,
                            IResult.PVGeneratorenergieAC.ValueAndUnitInCurrentUnitSystemPerYear(1)
                        ),
                        IResult.PVGeneratorenergieAC)
                        );
                CustomGraphStringList.Add(new KeyValuePair<string, SimulationResult>(
                            string.Format("{0} {1} ({2})",
                               Properties.Resources.RS_Anlagennutzungsgrad,
                               wrObjIndex,
                               IResult.WrStandBy.ValueAndUnitInCurrentUnitSystemPerYear(1)
                        ),
                        IResult.WrStandBy)
                        );
                wrObjIndex++;
            }
        }

    }
}
