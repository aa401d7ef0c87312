/*
 * Turns the simulation results held by the model singleton into presentation objects. It builds
 * line-chart Diagramm objects for monthly yield, performance ratio, irradiation, module
 * temperature and battery state of charge, and a three-column ResultsTable of annual key figures.
 * Most branches are chosen from the SystemData flags OffGrid, HasConsumption and HasBatterySytem.
 * The diagram builders fill the result tables of SimulationResults before reading them.
 * CreateDiagramms finds groups by name in ResultsTree, a list that nothing in this class adds to,
 * and renders their report diagrams to bitmaps.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.Main.Economy;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.ProgramConfiguration;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Simulation;
using Infragistics.UltraChart.Shared.Styles;

namespace QuareTix.PV.Main.Results
{
    
    /// <summary>
    /// Abstract; subclasses provide ShowResults, the economy mapping and the energy-balance grid,
    /// and can use the protected diagram builders and the overview table below.
    /// </summary>
    public abstract class ResultsDataPresenter
    {
        #region methods

        /// <summary>
        /// Reference read from the model singleton once, in the constructor; the chart builders
        /// read and fill tables through it, while CreateGridSimulation and the shading checks read
        /// ModelClass.Instance.Result again at call time.
        /// </summary>
        protected readonly SimulationResults SimulationResults;

        public List<KeyValuePair<string, SimulationResult>> CustomGraphStringList;

        /// <summary>
        /// Displays all relevent results of the simulation, propably in a GUI
        /// </summary>
        public abstract void ShowResults(IErgebnisView view);

        public abstract EconomyWrapper MappingOfEconomy();

        /// <summary>
        /// Backing list for ResultsTree, created empty in the constructor and never replaced, so
        /// every caller of ResultsTree works on this one instance.
        /// </summary>
        private readonly List<ResultsGroup> tree;

        #region constructors

        /// <summary>
        /// Runs for every derived presenter; because SimulationResults is read here,
        /// ModelClass.Instance.Result must already be set when a presenter is constructed.
        /// </summary>
        protected ResultsDataPresenter()
        {
            tree = new List<ResultsGroup>();
            SimulationResults = ModelClass.Instance.Result.SimulationResults;
        }

        #endregion

        /// <summary>
        /// Contains all available ResultsGroups
        /// </summary>
        public List<ResultsGroup> ResultsTree
        {
            // Returns the field itself, not a copy, so groups added to or removed from this list
            // change what CreateDiagramms can find.
            get { return tree; }
        }


        /// <summary>
        /// returns a diagram with the monthly pv generation
        /// </summary>
        /// <returns></returns>
        protected Diagramm Ertragsdiagramm
        {
            // Each read builds a new Diagramm and may fill result tables as a side effect, so
            // reading the property twice does that work twice.
            get
            {
                // Fills the tables only when the monthly generation table is still missing;
                // CreateDiagrammeSimulation refills them on every call before it reads this
                // property.
                if (SimulationResults.PvGeneratorenergieTable == null)
                    SimulationResults.FillResultsTables();

                // Starts from the generation-only table as a line chart marked for the report; the
                // data is replaced below when a consumption profile exists.
                var diagramm = new Diagramm(SimulationResults.PvGeneratorenergieTable, Resources.RS_SolarErtrag, Resources.RS_Energie, Resources.RS_Monat)
                {
                    ChartType = ChartType.LineChart,
                    IsPartOfReport = true
                };


                if (ModelClass.Instance.SystemData.HasConsumption)
                {
                    // Unlike the lazy fill above, the combined generation and consumption table is
                    // rebuilt on every read of the property whenever consumption is present.
                    SimulationResults.FillGeneratorUndVerbrauchsTable();

                    diagramm.Data = SimulationResults.PvGeneratorEnergieUndVerbrauchTable;
                    // Appends the consumption suffix after a space, so the title tells the
                    // combined chart apart from the pure yield chart.
                    diagramm.Titel += " " + Resources.RS_MitVerbrauch;
                }


                // Worked counts: on-grid without consumption gives 1 entry, on-grid with
                // consumption 5, with consumption and battery 6 (direct self-consumption and
                // battery energy replace plain self-consumption), and off-grid always 7.
                var legend = new List<string>();

                // HasConsumption and HasBatterySytem shape the legend only in the on-grid branch;
                // the off-grid list below ignores both flags.
                if (!ModelClass.Instance.SystemData.OffGrid)
                {
                    legend.Add(Resources.RS_PVGeneratorEnergie);

                    if (ModelClass.Instance.SystemData.HasConsumption)
                    {
                        legend.Add(Resources.RS_VerbraucherEnergie);

                        if (ModelClass.Instance.SystemData.HasBatterySytem)
                        {
                            legend.Add(Resources.RS_Direkter_Eigenverbrauch);
                            legend.Add(Resources.RS_Batterieenergie);
                        }
                        else
                        {
                            legend.Add(Resources.RS_Eigenverbrauch);
                        }

                        legend.Add(Resources.RS_Netzbezug);
                        legend.Add(Resources.RS_Netzeinspeisung);
                    }
                }
                else
                {
                    legend.Add(Resources.RS_MaximalePVEnergie);
                    legend.Add(Resources.RS_NutzbarePVEnergie);
                    legend.Add(Resources.RS_VerbrauchLastabwurf);
                    legend.Add(Resources.RS_AufgenommeneEnergie);
                    legend.Add(Resources.RS_AbgegebeneEnergie);
                    legend.Add(Resources.RS_ZusatzgeneratorEnergie);
                    legend.Add(Resources.RS_Systemverluste);
                }

                diagramm.Legende = legend;

                return diagramm;
            }
        }

        /// <summary>
        /// Renders the report diagrams of one results group to bitmaps, with the bitmap as key and
        /// the diagram title as value, so two diagrams with the same title still get separate
        /// entries.
        /// </summary>
        public Dictionary<Bitmap, string> CreateDiagramms(string identifier)
        {
            var retVal = new Dictionary<Bitmap, string>();

            // Takes the first group whose Name equals identifier exactly; if none matches,
            // ElementAt(0) on the empty list throws ArgumentOutOfRangeException, so callers must
            // pass a name present in ResultsTree.
            var group = ResultsTree.Where(aG => aG.Name == identifier).ToList().ElementAt(0);
            // A group whose diagram list is null yields an empty dictionary rather than an error.
            if (group.Diagramme != null)
            {
                var diagrams = group.Diagramme;
                foreach (var diagramm in diagrams.Where(a => a.IsPartOfReport))
                {
                    // A new ucDiagrammResults control renders each diagram; only diagrams flagged
                    // IsPartOfReport are included, such as the yield chart from Ertragsdiagramm.
                    retVal.Add(new ucDiagrammResults().ToBitmapChart(diagramm), diagramm.Titel);
                }
            }

            return retVal;
        }

        public abstract ResultsGroup.ResultsTable CreateGridEnergieBilanz(bool IsResultLogger);

        /// <summary>
        /// creates the ResultsTable for the simulation
        /// </summary>
        public virtual ResultsGroup.ResultsTable CreateGridSimulation()
        {
            // Reads the result from the singleton at call time rather than through the
            // SimulationResults field; both are the same object unless the model's result was
            // replaced after construction.
            var ergebnisse = ModelClass.Instance.Result.SimulationResults;
            var ErgebnisseUebersicht = new ResultsGroup.ResultsTable();

            // Label, value and unit columns; every row the helpers add, spacer and header rows
            // included, supplies exactly three cells in this order.
            ErgebnisseUebersicht.Columns.Add("Ergebnisse", typeof(string));
            ErgebnisseUebersicht.AddNumericColumn("Wert", typeof(string));
            ErgebnisseUebersicht.Columns.Add("Einheit", typeof(string));

            // Relative column widths 60/20/20, one weight per column in column order, summing to
            // 100.
            ErgebnisseUebersicht.FillWeights.Add(60);
            ErgebnisseUebersicht.FillWeights.Add(20);
            ErgebnisseUebersicht.FillWeights.Add(20);
            // Every layout starts under the PV system heading; the helpers add their own later
            // section headers.
            ErgebnisseUebersicht.AddHeaderRow(new object[] { Resources.RS_PVAnlage, string.Empty, string.Empty });

            // Ansicht für "netzgekoppelt ohne Batterie"
            bool view1 = !ModelClass.Instance.SystemData.HasConsumption && !ModelClass.Instance.SystemData.OffGrid && !ModelClass.Instance.SystemData.HasBatterySytem;
            // Ansicht für "netzgekoppelt mit Verbraucher"
            bool view2 = ModelClass.Instance.SystemData.HasConsumption && !ModelClass.Instance.SystemData.OffGrid && !ModelClass.Instance.SystemData.HasBatterySytem;
            // Ansicht für "netzgekoppelt mit Verbraucher und Batterie"
            bool view3 = ModelClass.Instance.SystemData.HasConsumption && !ModelClass.Instance.SystemData.OffGrid && ModelClass.Instance.SystemData.HasBatterySytem;

            // The three flags select one of four layouts. Example: OffGrid false, HasConsumption
            // true and HasBatterySytem false give view2. Any combination not matched by view1 to
            // view3, including on-grid with a battery but no consumption, falls through to the
            // off-grid layout.
            if (view1)
                AddSimulationDataToTable(ErgebnisseUebersicht, ergebnisse); // Ansicht1: netzgekoppelt ohne Batterie
            else if (view2)
                AddSimulationConsumptionDataToTable(ErgebnisseUebersicht, ergebnisse); // Ansicht2: netzgekoppelt mit Verbraucher
            else if (view3)
                AddSimulationBatteryConsumptionDataToTable(ErgebnisseUebersicht, ergebnisse); // Ansicht3: netzgekoppelt mit Verbraucher und Batterie
            else
                AddOffGridDataToTable(ErgebnisseUebersicht, ergebnisse);


            return ErgebnisseUebersicht;
        }

        /// <summary>
        /// Returns charts in a fixed order: yield (on-grid only), combined yield of all inverters,
        /// PR, combined PR of all inverters, irradiation, temperature and state of charge (battery
        /// only). Per-inverter, per-field and per-field temperature charts are nested in the
        /// Diagrams list of their combined chart, except that a lone field's irradiation chart is
        /// added directly.
        /// </summary>
        protected List<Diagramm> CreateDiagrammeSimulation()
        {
            // Refills all result tables on every call, so the tables read below reflect the
            // current SimulationResults.
            SimulationResults.FillResultsTables();

            var diagramme = new List<Diagramm>();
            var axisLabel = Resources.RS_Monat;

            // Off-grid systems get no yield chart in this list.
            if (!ModelClass.Instance.SystemData.OffGrid)
                diagramme.Add(Ertragsdiagramm);

            // wrNames is filled only in the multi-inverter block below; the PR block further down
            // indexes it and so depends on that block having run.
            var wrNames = new List<string>();

            if (SimulationResults.WrGeneratorenergieTables.Count > 1)
            {
                var leg = new List<string>();
                var j = 1;
                // Flattens the wiring groups in iteration order; each WrObj gets a running number
                // j starting at 1, and the loops below pair these names with
                // WrGeneratorenergieTables and WrPrTables by position.
                var lib = VerschaltungsGetter.GetVerschaltung();
                foreach (WrObj item in lib.SelectMany(a => a))
                {
                    // Example: the second entry with Haeufigkeit 3 gives "<inverter label> 2 3 x
                    // <inverter name>", and its legend line puts the generator-energy label in
                    // front of that text.
                    wrNames.Add(string.Format("{0} {1} {2} x {3}", Resources.RS_Wechselrichter, j, item.Haeufigkeit, item.Inverter.Name));
                    leg.Add(Resources.RS_PVGeneratorEnergie + " " + wrNames.Last());
                    j++;
                }

                // The combined chart shows PvGeneratorenergieAlleTable, with one legend entry per
                // flattened inverter.
                var d = new Diagramm(SimulationResults.PvGeneratorenergieAlleTable, Resources.RS_ErtragsprognoseAlleWR, Resources.RS_Energie, Resources.RS_Monat) { ChartType = ChartType.LineChart, Legende = leg };

                diagramme.Add(d);

                // j restarts at 0 because it now indexes wrNames, whose first element was numbered
                // 1 above.
                j = 0;
                foreach (var dt in SimulationResults.WrGeneratorenergieTables)
                {
                    var r = dt;

                    var d1 = new Diagramm(r, Resources.RS_SolarErtrag + " " + wrNames[j], Resources.RS_Energie, Resources.RS_Monat)
                    {
                        ChartType = ChartType.LineChart,
                        Legende = new List<string> { Resources.RS_PVGeneratorEnergie }
                    };
                    // Each single-inverter chart is nested under the combined one instead of being
                    // added to the returned list.
                    d.Diagrams.Add(d1);
                    j++;
                }
            }

            // The PR unit name is inserted into the PR resource string to form the axis label,
            // which the per-inverter PR charts reuse.
            var unit = string.Format(Resources.RS_Anlagennutzungsgrad, SimulationResults.PR.UnitNameInCurrentUnitSystem);

            var dia = new Diagramm(SimulationResults.PrTable, Resources.RS_Anlagennutzungsgrad, unit, axisLabel)
            {
                ChartType = ChartType.LineChart,
                Legende = new List<string> { Resources.RS_Anlagennutzungsgrad }
            };

            diagramme.Add(dia);

            // Needs on-grid and more than one PR table; wrNames[j] then requires that the yield
            // block produced at least as many names as there are PR tables, or the indexing throws
            // ArgumentOutOfRangeException.
            if (!ModelClass.Instance.SystemData.OffGrid && SimulationResults.WrPrTables.Count > 1)
            {
                var leg = new List<string>();

                var j = 0;
                foreach (var dt in SimulationResults.WrPrTables)
                {
                    var r = dt;

                    // Legend names are taken by position from wrNames, one per PR table.
                    leg.Add(Resources.RS_Anlagennutzungsgrad + " " + wrNames[j]);
                    j++;
                }

                var d = new Diagramm(SimulationResults.PrAlleTable, Resources.RS_AnlagennutzungsgradAlleWr, unit, axisLabel)
                {
                    ChartType = ChartType.LineChart,
                    Legende = leg
                };
                diagramme.Add(d);

                j = 0;
                // Per-inverter PR charts are nested under the combined PR chart, just as the
                // per-inverter yield charts are.
                foreach (var dt in SimulationResults.WrPrTables)
                {
                    var r = dt;

                    var d1 = new Diagramm(r, Resources.RS_Anlagennutzungsgrad + " " + wrNames[j], unit, axisLabel)
                    {
                        ChartType = ChartType.LineChart,
                        Legende = new List<string>
                        {Resources.RS_Anlagennutzungsgrad}
                    };
                    d.Diagrams.Add(d1);
                    j++;
                }
            }

            // Module field names in model order; the irradiation and temperature loops pair them
            // with result tables by index.
            var modulNames = ModelClass.Instance.PVModule.Modulfelder.Select(a => a.ModulflaechenName).ToList();

            // The first three legend lines show annual irradiation totals with one decimal, taken
            // from ResultsMeteo and SimulationResults.
            var legEinstrahlung = new List<string>
            {
                string.Format("{0} = {1}", Resources.RS_EinstrahlungHor, SimulationResults.ResultsMeteo.EinstrahlungHor.ValueAndUnitInCurrentUnitSystemPerYear(1)),
                string.Format("{0} = {1}", Resources.RS_EinstrahlungGeneigtOhne, SimulationResults.EinstrahlungGeneigtOhneVerschattungUndReflexion.ValueAndUnitInCurrentUnitSystemPerYear(1)),
                string.Format("{0} = {1}", Resources.RS_EinstrahlungGeneigt, SimulationResults.EinstrahlungGeneigt.ValueAndUnitInCurrentUnitSystemPerYear(1))
            };

            // From here on unit holds the energy axis label instead of the PR label.
            unit = Resources.RS_Energie;

            /* Diagramm von jedem Modulfeld */
            var j1 = 0;
            var dias = new List<Diagramm>();
            // One irradiation chart per module field table; the j1-th table takes its name from
            // the j1-th entry of Modulfelder, so both must be in the same order and the model
            // needs at least as many fields as tables.
            foreach (var dt in SimulationResults.ModulEinstrahlungTables)
            {
                var r = dt;
                var eheader = ModelClass.Instance.PVModule.Modulfelder[j1].ModulflaechenName;
                j1++;
                // With a single table the plain irradiation title is used; with several, " für "
                // and the field name are appended.
                var header = SimulationResults.ModulEinstrahlungTables.Count > 1
                                 ? Resources.RS_Einstrahlung + " für " + eheader
                                 : Resources.RS_Einstrahlung;
                // Every per-field chart is given legEinstrahlung, which the multi-field branch
                // below extends with per-module lines.
                var d = new Diagramm(r, header, unit, axisLabel) { ChartType = ChartType.LineChart, Legende = legEinstrahlung };
                dias.Add(d);
            }

            j1 = 0;
            // With no field tables nothing is added; with one, that chart goes straight into the
            // list; with several, a combined chart is added and the per-field charts are nested
            // under it.
            if (dias.Count > 0)
            {
                if (SimulationResults.ModulEinstrahlungTables.Count > 1)
                {
                    foreach (var item in SimulationResults.ResultsPVModule)
                    {
                        // One extra line per PV module result, with its name taken from modulNames
                        // by the same index. Placeholder {1} receives the field name and {2} the
                        // annual tilted irradiation, so the text reads label (value, Quantile
                        // name).
                        legEinstrahlung.Add(string.Format("{0} ({2}, Quantile {1})",
                                                      Resources.RS_EinstrahlungGeneigt,
                                                      modulNames[j1],
                                                      item.EinstrahlungGeneigt.ValueAndUnitInCurrentUnitSystemPerYear(1)));
                        j1++;
                    }
                    var d = new Diagramm(SimulationResults.ModulEinstrahlungAlleTable, Resources.RS_Einstrahlung_pro_Modulfläche, unit, axisLabel)
                    {
                        ChartType = ChartType.LineChart,
                        Legende = legEinstrahlung
                    };
                    diagramme.Add(d);
                    // The per-field charts are nested under the combined chart after it has been
                    // added to the list.
                    d.Diagrams.AddRange(dias);
                }
                else
                {
                    diagramme.Add(dias[0]);
                }
            }

            // The temperature axis label is built from the unit name of the outside temperature.
            unit = string.Format(Resources.RS_Temperatur, SimulationResults.ResultsMeteo.Aussentemperatur.UnitNameInCurrentUnitSystem);
            var legendeTemperatur = new List<string> { Resources.RS_Außentemperatur };
            // The legend starts with the outside temperature. With several field tables one module
            // temperature line per field name follows, otherwise a single generic line. Example:
            // fields A and B give three entries.
            if (SimulationResults.ModulTemperaturTables.Count > 1)
            {
                legendeTemperatur.AddRange(modulNames.Select(a => Resources.RS_Modultemperatur + " für " + a).ToList());
            }
            else
            {
                legendeTemperatur.Add(Resources.RS_Modultemperatur);
            }

            // Unlike the irradiation chart, the temperature chart is always added, from
            // ModultemperaturAlleTable, even for a single field.
            var d4 = new Diagramm(SimulationResults.ModultemperaturAlleTable, Resources.RS_Temperatur, unit, axisLabel)
            {
                ChartType = ChartType.LineChart,
                Legende = legendeTemperatur
            };

            diagramme.Add(d4);

            j1 = 0;
            if (SimulationResults.ModulTemperaturTables.Count > 1)
            {
                // With several fields the combined chart is retitled, and per-field charts with a
                // two-line legend are nested under it, named by modulNames in table order.
                d4.Titel = Resources.RS_Temperatur_pro_Modulfläche;
                foreach (var dt in SimulationResults.ModulTemperaturTables)
                {
                    var r = dt;
                    unit = string.Format(Resources.RS_Temperatur, SimulationResults.ResultsMeteo.Aussentemperatur.UnitNameInCurrentUnitSystem);
                    var legend = new List<string>
                    {
                        Resources.RS_Außentemperatur,
                        Resources.RS_Modultemperatur
                    };
                    var d = new Diagramm(r, Resources.RS_Temperatur + " für " + modulNames[j1], unit, axisLabel)
                    {
                        ChartType = ChartType.LineChart,
                        Legende = legend
                    };
                    d4.Diagrams.Add(d);
                    j1++;
                }
            }

            // The state-of-charge chart is added only for battery systems and comes last; its
            // legend holds the SOC series and the same label with " Grenzwert" appended.
            if (ModelClass.Instance.SystemData.HasBatterySytem)
            {
                var d = new Diagramm(SimulationResults.SOCTable, Resources.RS_SOC, Resources.RS_SOC, axisLabel)
                {
                    ChartType = ChartType.LineChart,
                    Legende = new List<string> { Resources.RS_SOC, Resources.RS_SOC + " Grenzwert" }
                };
                diagramme.Add(d);
            }
            return diagramme;
        }

        #region private methods
        
        /// <summary>
        /// Layout for on-grid without consumption: key figures, an optional shading-loss row, then
        /// annual feed-in, degraded first-year feed-in, stand-by consumption and avoided CO2.
        /// </summary>
        private void AddSimulationDataToTable(ResultsGroup.ResultsTable ErgebnisseUebersicht, SimulationResults ergebnisse)
        {
            // Generator power is rounded to one decimal, and the unit cell is the kWp resource.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GesamtGeneratorleistung.Round(1), Resources.RS_kWp });
            // Specific yield has two decimals and a unit made of its own unit name, a slash and
            // kWp; when that unit name is kWh the cell reads kWh/kWp.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_SpezJahresertrag, ergebnisse.SpezJahresErtrag.ValueInCurrentUnitSystem(2), string.Format("{0}/{1}", ergebnisse.SpezJahresErtrag.UnitNameInCurrentUnitSystem, Resources.RS_kWp) });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Anlagennutzungsgrad, ergebnisse.PR.ValueInCurrentUnitSystem(1), ergebnisse.PR.UnitNameInCurrentUnitSystem });
            // The shading-loss row needs a non-empty ModelStringWithoutShadow and a 3D model;
            // calling Equals on the string requires it to be non-null here, while the battery
            // layout uses string.IsNullOrEmpty.
            if (!ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow.Equals(string.Empty))
            {
                if (ModelClass.Instance.SystemData.Has3D)
                {
                    ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_ErtragsminderungDurchAbschattung, ergebnisse.ErtragsminderungDurchAbschattung.ValueInCurrentUnitSystem(1), ergebnisse.ErtragsminderungDurchAbschattung.UnitNamePerYearInCurrentUnitSystem });
                }
            }

            // Rows of three empty strings act as spacers between blocks.
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Netzeinspeisung, ergebnisse.ResultsVerbrauch.Netzeinspeisung.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Netzeinspeisung.UnitNamePerYearInCurrentUnitSystem });

            //Hinzugefügt für degradierte Netzeinspeiseerträge
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_DegradierteNetzeinspeisungImErstenJahr, ergebnisse.ResultsVerbrauch.NetzeinspeisungDegradiert.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.NetzeinspeisungDegradiert.UnitNamePerYearInCurrentUnitSystem });

            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Stand_By_Verbrauch, ergebnisse.WrStandBy.ValueInCurrentUnitSystem(0), ergebnisse.WrStandBy.UnitNamePerYearInCurrentUnitSystem });
            // Avoided CO2 uses the standard "n0" format, which gives no decimals and culture group
            // separators, so 12346 becomes "12,346" under a culture with comma grouping; the unit
            // is a fixed per-year resource, not a unit-system name.
            ErgebnisseUebersicht.Rows.Add(new object[] {Resources.RS_VermiedeneCO2Emissionen, ergebnisse.Emissionseinsparung.Round(0).ToString("n0"), Resources.ReportWriter_ErgebnisseFuerUebersicht_kg_Jahr});
        }

        #region For ResultsList

        /// <summary>
        /// Layout for on-grid with consumption and no battery: PV block, energy split, shares, then
        /// a consumer section.
        /// </summary>
        private void AddSimulationConsumptionDataToTable(ResultsGroup.ResultsTable ErgebnisseUebersicht, SimulationResults ergebnisse)
        {
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GesamtGeneratorleistung.Round(1), Resources.RS_kWp });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_SpezJahresertrag, ergebnisse.SpezJahresErtrag.ValueInCurrentUnitSystem(2), string.Format("{0}/{1}", ergebnisse.SpezJahresErtrag.UnitNameInCurrentUnitSystem, Resources.RS_kWp) });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Anlagennutzungsgrad, ergebnisse.PR.ValueInCurrentUnitSystem(1), ergebnisse.PR.UnitNameInCurrentUnitSystem });
            if (!ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow.Equals(string.Empty))
            {
                if (ModelClass.Instance.SystemData.Has3D)
                {
                    ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_ErtragsminderungDurchAbschattung, ergebnisse.ErtragsminderungDurchAbschattung.ValueInCurrentUnitSystem(1), ergebnisse.ErtragsminderungDurchAbschattung.UnitNamePerYearInCurrentUnitSystem });
                }
            }
            
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_PVGeneratorEnergie, ergebnisse.PVGeneratorenergieAC.ValueInCurrentUnitSystem(0), ergebnisse.PVGeneratorenergieAC.UnitNamePerYearInCurrentUnitSystem });
            // Self-consumption appears twice, here in the energy split and below as the coverage
            // by PV, both read from ResultsVerbrauch.Eigenverbrauch.
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Eigenverbrauch), ergebnisse.ResultsVerbrauch.Eigenverbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Eigenverbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Netzeinspeisung), ergebnisse.ResultsVerbrauch.Netzeinspeisung.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Netzeinspeisung.UnitNamePerYearInCurrentUnitSystem });
            // The curtailment row depends only on the FeatureSettings flag, so the row count of
            // this layout varies by one with that setting.
            if (FeatureSettings.Inst.WithEinspeiseAbregelung)
                ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_EinspeiseAbregelung), ergebnisse.ResultsVerbrauch.EinspeiseAbregelung.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.EinspeiseAbregelung.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            // Ratio rows such as the self-consumption share and the solar coverage use one decimal
            // and the plain unit name, not the per-year unit name of the energy rows.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RSEigenverbrauchsanteil, ergebnisse.ResultsVerbrauch.Eigenverbrauchsanteil.ValueInCurrentUnitSystem(1), ergebnisse.ResultsVerbrauch.Eigenverbrauchsanteil.UnitNameInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_VermiedeneCO2Emissionen, ergebnisse.Emissionseinsparung.Round(0).ToString("n0"), Resources.ReportWriter_ErgebnisseFuerUebersicht_kg_Jahr});
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            // Starts the consumer section, with empty value and unit cells.
            ErgebnisseUebersicht.AddHeaderRow(Resources.RS_Verbraucher, string.Empty, string.Empty);
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_VerbraucherEnergie, ergebnisse.ResultsVerbrauch.Verbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Verbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Stand_By_Verbrauch, ergebnisse.WrStandBy.ValueInCurrentUnitSystem(0), ergebnisse.WrStandBy.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Gesamtverbrauch, ergebnisse.VerbrauchInclWrStandBy.ValueInCurrentUnitSystem(0), ergebnisse.VerbrauchInclWrStandBy.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Results_GedecktDurchPV), ergebnisse.ResultsVerbrauch.Eigenverbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Eigenverbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Results_GedecktDurchNetz), ergebnisse.ResultsVerbrauch.Netzbezug.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Netzbezug.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_SolareDeckungsrate, ergebnisse.ResultsVerbrauch.Solaredeckungsrate.ValueInCurrentUnitSystem(1), ergebnisse.ResultsVerbrauch.Solaredeckungsrate.UnitNameInCurrentUnitSystem });
        }

        /// <summary>
        /// Layout for on-grid with consumption and battery: like the consumption layout, but it
        /// uses direct self-consumption, lists battery charging from PV and grid, splits coverage
        /// three ways and ends with a battery section.
        /// </summary>
        private void AddSimulationBatteryConsumptionDataToTable(ResultsGroup.ResultsTable ErgebnisseUebersicht, SimulationResults ergebnisse)
        {
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GesamtGeneratorleistung.Round(1), Resources.RS_kWp });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_SpezJahresertrag, ergebnisse.SpezJahresErtrag.ValueInCurrentUnitSystem(2), string.Format("{0}/{1}", ergebnisse.SpezJahresErtrag.UnitNameInCurrentUnitSystem, Resources.RS_kWp) });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Anlagennutzungsgrad, ergebnisse.PR.ValueInCurrentUnitSystem(1), ergebnisse.PR.UnitNameInCurrentUnitSystem });
            // A null ModelStringWithoutShadow is treated like an empty one here and skips the
            // shading row.
            if (!string.IsNullOrEmpty(ModelClass.Instance.Result.SimulationResults.ModelStringWithoutShadow))
            {
                if (ModelClass.Instance.SystemData.Has3D)
                {
                    ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_ErtragsminderungDurchAbschattung, ergebnisse.ErtragsminderungDurchAbschattung.ValueInCurrentUnitSystem(1), ergebnisse.ErtragsminderungDurchAbschattung.UnitNamePerYearInCurrentUnitSystem });
                }
            }

            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_PVGeneratorEnergie, ergebnisse.PVGeneratorenergieAC.ValueInCurrentUnitSystem(0), ergebnisse.PVGeneratorenergieAC.UnitNamePerYearInCurrentUnitSystem });
            // Uses DirekterEigenverbrauch instead of Eigenverbrauch; the same value returns below
            // as the coverage by PV.
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Eigenverbrauch), ergebnisse.ResultsVerbrauch.DirekterEigenverbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.DirekterEigenverbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Netzeinspeisung), ergebnisse.ResultsVerbrauch.Netzeinspeisung.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Netzeinspeisung.UnitNamePerYearInCurrentUnitSystem });
            if (FeatureSettings.Inst.WithEinspeiseAbregelung)
                ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_EinspeiseAbregelung), ergebnisse.ResultsVerbrauch.EinspeiseAbregelung.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.EinspeiseAbregelung.UnitNamePerYearInCurrentUnitSystem });
            // BatteryPVCharge is shown in the energy split here and again in the battery section
            // below.
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Batterieaufladung), ergebnisse.ResultsBattery.BatteryPVCharge.ValueInCurrentUnitSystem(0), ergebnisse.ResultsBattery.BatteryPVCharge.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RSEigenverbrauchsanteil, ergebnisse.ResultsVerbrauch.Eigenverbrauchsanteil.ValueInCurrentUnitSystem(1), ergebnisse.ResultsVerbrauch.Eigenverbrauchsanteil.UnitNameInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_VermiedeneCO2Emissionen, ergebnisse.Emissionseinsparung.Round(0).ToString("n0"), Resources.ReportWriter_ErgebnisseFuerUebersicht_kg_Jahr});
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.AddHeaderRow(Resources.RS_Verbraucher, string.Empty, string.Empty);
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_VerbraucherEnergie, ergebnisse.ResultsVerbrauch.Verbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Verbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Stand_By_Verbrauch, ergebnisse.WrStandBy.ValueInCurrentUnitSystem(0), ergebnisse.WrStandBy.UnitNamePerYearInCurrentUnitSystem });
            // Battery charging from the grid is listed among the consumers; the label joins two
            // resources with spaces.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Batterieaufladung + " " + Resources.RS_Netz + " ", ergebnisse.ResultsBattery.BatteryGridCharge.ValueInCurrentUnitSystem(0), ergebnisse.ResultsBattery.BatteryGridCharge.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            // The total uses VerbrauchInclWrStandByAndBatteryLoad rather than the
            // VerbrauchInclWrStandBy of the other layouts.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Gesamtverbrauch, ergebnisse.VerbrauchInclWrStandByAndBatteryLoad.ValueInCurrentUnitSystem(0), ergebnisse.VerbrauchInclWrStandByAndBatteryLoad.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Results_GedecktDurchPV), ergebnisse.ResultsVerbrauch.DirekterEigenverbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.DirekterEigenverbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Results_GedecktDurchNetz), ergebnisse.ResultsVerbrauch.Netzbezug.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Netzbezug.UnitNamePerYearInCurrentUnitSystem });
            // Coverage is split three ways: direct PV, grid draw and battery discharge, each with
            // zero decimals.
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Results_GedecktDurchBatterie), ergebnisse.ResultsBattery.BatteryDischarge.ValueInCurrentUnitSystem(0), ergebnisse.ResultsBattery.BatteryDischarge.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            // The autarky row reads Solaredeckungsrate, the value the non-battery layout shows
            // under the solar coverage label.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Autarkiegrad, ergebnisse.ResultsVerbrauch.Solaredeckungsrate.ValueInCurrentUnitSystem(1), ergebnisse.ResultsVerbrauch.Solaredeckungsrate.UnitNameInCurrentUnitSystem});
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.AddHeaderRow(Resources.RS_Batteriesystem, string.Empty, string.Empty);
            ErgebnisseUebersicht.Rows.Add(new object[] {string.Format("{0} {1}", Resources.RS_Batterieaufladung, Resources.RS_PVAnlage), ergebnisse.ResultsBattery.BatteryPVCharge.ValueInCurrentUnitSystem(0), ergebnisse.ResultsBattery.BatteryPVCharge.UnitNamePerYearInCurrentUnitSystem});
            ErgebnisseUebersicht.Rows.Add(new object[] {string.Format("{0} {1}", Resources.RS_Batterieaufladung, Resources.RS_Netz), ergebnisse.ResultsBattery.BatteryGridCharge.ValueInCurrentUnitSystem(0), ergebnisse.ResultsBattery.BatteryGridCharge.UnitNamePerYearInCurrentUnitSystem});
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Verbrauchsdeckung_Batteriesystem, ergebnisse.ResultsBattery.BatteryDischarge.ValueInCurrentUnitSystem(0), ergebnisse.ResultsBattery.BatteryDischarge.UnitNamePerYearInCurrentUnitSystem });
            // The cycle load keeps one decimal and its own unit name.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Zyklenbelastung, ergebnisse.ResultsBattery.Zyklenbelastung.ValueInCurrentUnitSystem(1), ergebnisse.ResultsBattery.Zyklenbelastung.UnitNameInCurrentUnitSystem });
            // Battery lifetime uses one decimal and a fixed years resource instead of a
            // unit-system name.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Lebensdauer, ergebnisse.ResultsBattery.Lebensdauer.ValueInCurrentUnitSystem(1), Resources.RS_JahreOhneKlammern});
        }

        /// <summary>
        /// Used for off-grid systems and for every flag combination not matched in
        /// CreateGridSimulation. It lists the PV block, a consumer section, an optional back-up
        /// generator section, a battery section with per-cluster figures, and whole-system
        /// efficiency and losses.
        /// </summary>
        private void AddOffGridDataToTable(ResultsGroup.ResultsTable ErgebnisseUebersicht, SimulationResults ergebnisse)
        { 
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_PVGeneratorleistung, ModelClass.Instance.PVModule.GesamtGeneratorleistung.Round(1), Resources.RS_kWp });
            // Specific yield comes from ResultsOffGrid with zero decimals, unlike the two decimals
            // of the grid-connected layouts, while PR still comes from the shared results.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_SpezJahresertrag, ergebnisse.ResultsOffGrid.SpezJahresErtrag.ValueInCurrentUnitSystem(0), string.Format("{0}/{1}", ergebnisse.ResultsOffGrid.SpezJahresErtrag.UnitNameInCurrentUnitSystem, Resources.RS_kWp) });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Anlagennutzungsgrad, ergebnisse.PR.ValueInCurrentUnitSystem(1), ergebnisse.PR.UnitNameInCurrentUnitSystem });
            // Usable (controlled) PV energy is listed before the maximum AC energy, and both are
            // taken from ResultsOffGrid.
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_NutzbarePVEnergie, ergebnisse.ResultsOffGrid.PVGeneratorenergie_geregelt.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.PVGeneratorenergie_geregelt.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_MaximalePVEnergie, ergebnisse.ResultsOffGrid.PVGeneratorenergieAC.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.PVGeneratorenergieAC.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.AddHeaderRow(Resources.RS_Verbraucher, string.Empty, string.Empty);
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_VerbraucherEnergie, ergebnisse.ResultsVerbrauch.Verbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.Verbrauch.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_VerbrauchLastabwurf, ergebnisse.ResultsVerbrauch.VerbrauchGeregelt.ValueInCurrentUnitSystem(0), ergebnisse.ResultsVerbrauch.VerbrauchGeregelt.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Stand_By_Verbrauch, ergebnisse.WrStandBy.ValueInCurrentUnitSystem(0), ergebnisse.WrStandBy.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Gesamtverbrauch, ergebnisse.VerbrauchInclWrStandBy.ValueInCurrentUnitSystem(0), ergebnisse.VerbrauchInclWrStandBy.UnitNamePerYearInCurrentUnitSystem });
            // The battery coverage here and the battery discharge row in the battery section both
            // read ClusterEnergyGiven.
            ErgebnisseUebersicht.Rows.Add(new object[] { string.Format("{0}", Resources.RS_Results_GedecktDurchBatterie), ergebnisse.ResultsOffGrid.ClusterEnergyGiven.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.ClusterEnergyGiven.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_SolareDeckungsrate, ergebnisse.ResultsVerbrauch.Solaredeckungsrate.ValueInCurrentUnitSystem(1), ergebnisse.ResultsVerbrauch.Solaredeckungsrate.UnitNameInCurrentUnitSystem });

            // The generator section, with its energy and fuel rows, appears only when
            // HasBackUpGenerator is set.
            if (ModelClass.Instance.SystemData.HasBackUpGenerator)
            {
                ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
                ErgebnisseUebersicht.AddHeaderRow(Resources.RS_Zusatzgenerator, string.Empty, string.Empty);
                ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_ZusatzgeneratorEnergie, ergebnisse.ResultsOffGrid.Zusatzgeneratorenergie.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.Zusatzgeneratorenergie.UnitNamePerYearInCurrentUnitSystem });
                ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Brennstoffverbrauch, ergebnisse.ResultsOffGrid.Brennstoffverbrauch.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.Brennstoffverbrauch.UnitNamePerYearInCurrentUnitSystem });
            }

            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            ErgebnisseUebersicht.AddHeaderRow(Resources.RS_Batteriesystem, string.Empty, string.Empty);
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Batterieaufladung, ergebnisse.ResultsOffGrid.ClusterEnergyTaken.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.ClusterEnergyTaken.UnitNamePerYearInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Verbrauchsdeckung_Batteriesystem, ergebnisse.ResultsOffGrid.ClusterEnergyGiven.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.ClusterEnergyGiven.UnitNamePerYearInCurrentUnitSystem });
            // Cluster rows are numbered from 1 in ClusterResults order, all cycle-load rows first
            // and then all lifetime rows. Example: two clusters give cycles Batterie 1, cycles
            // Batterie 2, lifetime Batterie 1, lifetime Batterie 2. An empty ClusterResults adds
            // no rows.
            var i1 = 1;
            foreach (var cr in ergebnisse.ClusterResults)
            {
                var cr1 = cr;
                ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Zyklenbelastung + " Batterie " + i1, cr1.Zyklenbelastung.ValueInCurrentUnitSystem(1), cr1.Zyklenbelastung.UnitNameInCurrentUnitSystem });
                i1++;
            }
            // Resetting the counter keeps the lifetime numbering in step with the cycle numbering
            // above.
            i1 = 1;
            foreach (var cr in ergebnisse.ClusterResults)
            {
                var cr1 = cr;
                ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Lebensdauer + " Batterie " + i1, cr1.LebensdauerBatterie.ValueInCurrentUnitSystem(1), Resources.RS_JahreOhneKlammern });
                i1++;
            }
            ErgebnisseUebersicht.Rows.Add(new object[] { "", "", "" });
            // Closing section for the whole system: efficiency with one decimal and annual losses
            // with none.
            ErgebnisseUebersicht.AddHeaderRow(Resources.RSGesamtAnlage, string.Empty, string.Empty);
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Systemwirkungsgrad, ergebnisse.ResultsOffGrid.Systemwirkungsgrad.ValueInCurrentUnitSystem(1), ergebnisse.ResultsOffGrid.Systemwirkungsgrad.UnitNameInCurrentUnitSystem });
            ErgebnisseUebersicht.Rows.Add(new object[] { Resources.RS_Systemverluste, ergebnisse.ResultsOffGrid.Systemverluste.ValueInCurrentUnitSystem(0), ergebnisse.ResultsOffGrid.Systemverluste.UnitNamePerYearInCurrentUnitSystem });
        }
        #endregion

        #endregion
    }
    #endregion
}
