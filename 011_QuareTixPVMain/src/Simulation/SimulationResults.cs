/*
 * Collects the outputs of one PV simulation run (meteo, consumption, battery, module, inverter,
 * off-grid, cluster and energy-balance results) and derives summary figures from them, such as
 * emission savings, module-averaged irradiation and temperature, performance ratio, specific yield
 * and shading loss. FillResultsTables and FillGeneratorUndVerbrauchsTable copy monthly series into
 * twelve-column DataTables, one row per series. GenerateEnergieBilanzTable turns the
 * energy-balance objects into nested string rows of name, value, unit and share. Several derived
 * properties read the first entry of EnergiebilanzResultsWrs or EnergiebilanzResultsPVFields, so
 * those lists must hold entries before they are used. Model settings come from the shared
 * ModelClass.Instance throughout.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Runtime.CompilerServices;

using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Meteo;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;
#endregion

namespace QuareTix.PV.Main.Simulation
{
    public partial class SimulationResults
    {
        #region Fields

        /// <summary>
        /// One entry per cluster; in off-grid mode FillResultsTables builds one SOC table per
        /// entry, in list order.
        /// </summary>
        public List<ClusterResult> ClusterResults;
        /// <summary>
        /// Entry 0 holds the whole-system balance, and InitializeEnergieBilanzresultTypes may add
        /// one entry per module field after it. PR reads entry 0, and each entry becomes one block
        /// of the meteo section of the energy balance.
        /// </summary>
        public List<EnergiebilanzResultsPVFeld> EnergiebilanzResultsPVFields;
        /// <summary>
        /// Entry 0 is the whole system, followed by one entry per occupied MPP tracker when the
        /// balance is split; each entry becomes one block of the PV section.
        /// </summary>
        public List<EnergiebilanzResultsVerschaltung> EnergiebilanzResultsVerschaltungen;
        /// <summary>
        /// Entry 0 is the whole system, followed by one entry per inverter object when the balance
        /// is split. PR, PVGeneratorenergieAC and WrStandBy read entry 0, and each entry becomes
        /// one block of the inverter section.
        /// </summary>
        public List<EnergiebilanzResultsWr> EnergiebilanzResultsWrs;
        /// <summary>
        /// One entry per inverter; FillResultsTables emits their AC energy and PR in this order, so
        /// table and row positions follow the list.
        /// </summary>
        public List<InverterResult> InverterResults;
        public bool LebensDauernBatterieSindNeuBerechnet;
        public BatteryResults ResultsBattery;
        public MeteoResults ResultsMeteo;
        public OffGridResults ResultsOffGrid;
        /// <summary>
        /// One entry per module; the averaging properties divide by this count, so with an empty
        /// list their values come out as NaN.
        /// </summary>
        public List<PVModuleResult> ResultsPVModule;
        public VerbrauchResults ResultsVerbrauch;

        /// <summary>
        /// Divisor of ErtragsminderungDurchAbschattung; a value of zero or below makes that loss 0
        /// instead of dividing.
        /// </summary>
        public double AvailablePVEnergyWithoutShadow;
        /// <summary>
        /// Backs CSV; it starts as an empty string, so the getter returns no null until a caller
        /// stores one.
        /// </summary>
        private string _csv;
        /// <summary>
        /// The DataTable fields in this block stay null until the Fill methods or the property
        /// setters assign them.
        /// </summary>
        private DataTable _csvDataTable;
        private DataTable _generatorVerbrauchPvEnergy;
        /// <summary>
        /// FillResultsTables sets this, _clusterEnergyTable and _zusatzgeneratorenergieTable only
        /// in off-grid mode.
        /// </summary>
        private List<DataTable> _clusterCollection;
        private DataTable _clusterEnergyTable;

        /// <summary>
        /// Backs Meldungen; the constructor creates it empty, but the setter can replace it with
        /// any list, including null.
        /// </summary>
        private List<SimulationsMeldung> _meldungen;
        /// <summary>
        /// Backing strings for ModelString and ModelStringWithoutShadow, both empty after
        /// construction.
        /// </summary>
        private string _modelString;
        private string _modelStringNOS;
        private DataTable _modulEinstrahlAlleTable;
        private List<DataTable> _modulEinstrahlCollection;
        private List<DataTable> _modulTempCollection;
        private DataTable _pVmodultempalletable;
        private DataTable _prAlleTable;
        private DataTable _prtable;
        private DataTable _pvgeneratorenergieAlleTable;
        private DataTable _pvgeneratorenergieTable;
        private DataTable _verbrauchTable;
        /// <summary>
        /// One single-row table per InverterResults entry, in the same order; _wrprtableCollection
        /// follows the same layout for PR.
        /// </summary>
        private List<DataTable> _wrgeneratorenergieTableCollection;
        private List<DataTable> _wrprtableCollection;


        private DataTable _zusatzgeneratorenergieTable;
        /// <summary>
        /// FillResultsTables recreates this on every call but adds rows only when the system has a
        /// battery.
        /// </summary>
        private DataTable _socTable;
        /// <summary>
        /// FillResultsTables recreates this with columns and adds no rows to it.
        /// </summary>
        private DataTable _energieBilanzTable;
        #endregion Fields 

        /// <summary>
        /// Every method and property accessor in this class carries NoInlining, which keeps the JIT
        /// from inlining it. The energy-balance lists are empty after construction, and First() on
        /// an empty list throws InvalidOperationException, so PR and WrStandBy need those lists
        /// filled, for example by InitializeEnergieBilanzresultTypes.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public SimulationResults()
        {
            _meldungen = new List<SimulationsMeldung>();
            _modelString = string.Empty;
            _modelStringNOS = string.Empty;
            _csv = string.Empty;
            // Single result objects for meteo, consumption, battery and off-grid are created here;
            // the lists start with no entries.
            ResultsMeteo = new MeteoResults();
            ResultsVerbrauch = new VerbrauchResults();
            ResultsBattery = new BatteryResults();
            ResultsPVModule = new List<PVModuleResult>();
            InverterResults = new List<InverterResult>();
            EnergiebilanzResultsPVFields = new List<EnergiebilanzResultsPVFeld>();
            EnergiebilanzResultsVerschaltungen = new List<EnergiebilanzResultsVerschaltung>();
            EnergiebilanzResultsWrs = new List<EnergiebilanzResultsWr>();
            ResultsOffGrid = new OffGridResults();
            ClusterResults = new List<ClusterResult>();
        }

        public string CSV
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _csv; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _csv = value; }
        }

        /// <summary>
        /// Diese Datentabelle enthält als Grundlage für die CSV-Datei für Ausgabe in der Visualisierung die einzelnen Ergebnisse in der jeweils einheitlichen Dimension (z.B. kWh).
        /// Für die Generierung der CSV-Datei wird diese Struktur mit gezielter Angabe der Nachkommastellen linear auf dne Übergabestring gemappt.
        /// </summary>
        public DataTable CSVDataTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _csvDataTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _csvDataTable = value; }
        }

        /// <summary>
        /// Jede Zeile ist dabei einem Bestandteil der Energiebilanz zugeordnet. Jede Tabelle steht für ein Projekt.
        /// </summary>
        public DataTable ClusterEnergyTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _clusterEnergyTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _clusterEnergyTable = value; }
        }

        /// <summary>
        /// Enthält für jedes Cluster eine Tabelle.
        /// Jede Zeile ist dabei einem Bestandteil der Energiebilanz zugeordnet. Jede Tabelle steht für ein Projekt.
        /// </summary>
        public List<DataTable> ClusterTables
        {
            // Null until FillResultsTables runs in off-grid mode; after that it holds one
            // single-row SOC table per ClusterResults entry.
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _clusterCollection; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _clusterCollection = value; }
        }

        /// <summary>
        /// Counts fed-in energy plus the consumption that own generation covered, then converts the
        /// total with the grid CO2 factor. With a battery the covered part is Verbrauch minus
        /// Netzbezug. Without a battery it is Eigenverbrauch minus WrStandBy, and only in that
        /// branch is the inverter balance read.
        /// </summary>
        public double Emissionseinsparung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // to each batterysystem belongs an systemwide or public utility
                bool hybridUse = ModelClass.Instance.SystemData.HasBatterySytem;
                // WrStandBy is the sign-flipped inverter self-consumption, so subtracting it adds
                // the stored value back. Example with battery: consumption 5000 and grid purchase
                // 2000 give 3000 covered.
                double hybridUtilitySIratio = hybridUse ? ResultsVerbrauch.Verbrauch.YearlyValueSI - ResultsVerbrauch.Netzbezug.YearlyValueSI : ResultsVerbrauch.Eigenverbrauch.YearlyValueSI - WrStandBy.YearlyValueSI;
                // 3600s = 1h
                double result = (ResultsVerbrauch.Netzeinspeisung.YearlyValueSI + hybridUtilitySIratio) * ModelClass.Instance.ACNetz.CO2kWh.Value / 3600d / 1000d / 1000d;
                // The divisions scale the SI yearly sum: a sum of 3.6e9 with a CO2 factor of 0.5
                // gives 3.6e9 × 0.5 / 3600 / 1000 / 1000 = 0.5.
                return result;
            }
        }

        /// <summary>
        /// Plain arithmetic mean of the tilted irradiation over all modules, with no weighting.
        /// </summary>
        public SimulationResult EinstrahlungGeneigt
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                List<SimulationResult> results = ResultsPVModule.Select(a => a.EinstrahlungGeneigt).ToList();
                SimulationResult result = Avg(results);
                // Avg builds its result with the default SimulationResult constructor, so the
                // quantity is set here after averaging.
                result.Quantity = Quantity.FlaechenbezogeneEnergie;
                return result;
            }
        }

        public SimulationResult EinstrahlungGeneigtOhneVerschattungUndReflexion
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Same averaging as EinstrahlungGeneigt, applied to the irradiation before shading
                // and reflection losses.
                var results = ResultsPVModule.Select(a => a.EinstrahlungGeneigtOhneVerschattungUndReflexion).ToList();
                SimulationResult result = Avg(results);
                result.Quantity = Quantity.FlaechenbezogeneEnergie;
                return result;
            }
        }

        /// <summary>
        /// Jede Zeile ist dabei einem Bestandteil der Energiebilanz zugeordnet.
        /// </summary>
        public DataTable EnergieBilanzTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _energieBilanzTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _energieBilanzTable = value; }
        }

        public List<SimulationsMeldung> Meldungen
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _meldungen; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _meldungen = value; }
        }

        public string ModelString
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _modelString; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _modelString = value; }
        }

        public string ModelStringWithoutShadow
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _modelStringNOS; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _modelStringNOS = value; }
        }

        /// <summary>
        /// Erster Wert Externe Temperatur, dann die MOdultemperaturen aller Module
        /// </summary>
        public DataTable ModultemperaturAlleTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _pVmodultempalletable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _pVmodultempalletable = value; }
        }

        /// <summary>
        /// Row 0 holds horizontal global irradiation, then one row per module in ResultsPVModule
        /// order, as filled by FillResultsTables.
        /// </summary>
        public DataTable ModulEinstrahlungAlleTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _modulEinstrahlAlleTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _modulEinstrahlAlleTable = value; }
        }

        public List<DataTable> ModulEinstrahlungTables
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _modulEinstrahlCollection; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _modulEinstrahlCollection = value; }
        }

        /// <summary>
        /// One two-row table per module (outside temperature, module temperature), in
        /// ResultsPVModule order.
        /// </summary>
        public List<DataTable> ModulTemperaturTables
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _modulTempCollection; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _modulTempCollection = value; }
        }

        public SimulationResult Modultemperatur
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Unweighted mean module temperature; the quantity is set to Temperatur after
                // averaging.
                var results = ResultsPVModule.Select(a => a.Modultemperatur).ToList();
                SimulationResult result = Avg(results);
                result.Quantity = Quantity.Temperatur;
                return result;
            }
        }


        public SimulationResult PR
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {

                // Uses the whole-system entries (index 0) of the inverter and PV-field balances,
                // with overall module efficiency as eta and total generator area as a. The
                // SimulationResult overload of CalculatePr is called, so the monthly values are
                // real per-month ratios.
                SimulationResult pvGain = EnergiebilanzResultsWrs.First().EB_WR5_PVEnergieAC;
                SimulationResult standby = EnergiebilanzResultsWrs.First().EB_WR3_Eigenverbrauch;

                SimulationResult meteoReflexion = EnergiebilanzResultsPVFields.First().EB_Meteo4_Reflexion;
                SimulationResult meteoGlobalAufModul = EnergiebilanzResultsPVFields.First().EB_Meteo5_GlobalstrahlungAufModul;

                return CalculatePr(pvGain, standby, meteoReflexion, meteoGlobalAufModul, ModelClass.Instance.PVModule.GesamtWirkungsgradUI, ModelClass.Instance.PVModule.GesamtGeneratorflaeche);
            }
        }

        public SimulationResult PVGeneratorenergieAC
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Guards against null and empty, so SpezJahresErtrag,
                // ErtragsminderungDurchAbschattung and the table fillers get a fresh Energie
                // result instead of an exception when no inverter balance exists.
                if (EnergiebilanzResultsWrs != null && EnergiebilanzResultsWrs.Count > 0)
                {
                    return EnergiebilanzResultsWrs.First().EB_WR6_EingespeisteEnergie;
                }
                else
                    return new SimulationResult(Quantity.Energie);
            }
        }

        public SimulationResult ErtragsminderungDurchAbschattung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                SimulationResult result = new SimulationResult(Quantity.Prozent);
                // Shading loss share = 1 − (AC energy − EinspeiseAbregelung) / energy without
                // shadow. Example: 950 AC, 0 curtailment and 1000 available give 0.05. Only the
                // yearly value is set.
                if (this.AvailablePVEnergyWithoutShadow > 0)
                { result.YearlyValueSI = 1 - (this.PVGeneratorenergieAC.YearlyValueSI - this.ResultsVerbrauch.EinspeiseAbregelung.YearlyValueSI) / this.AvailablePVEnergyWithoutShadow; }
                else
                { result.YearlyValueSI = 0; }
                return result;
            }
        }

        public DataTable PrAlleTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _prAlleTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _prAlleTable = value; }
        }

        /// <summary>
        /// One row with the whole-system PR, using digits argument 2.
        /// </summary>
        public DataTable PrTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _prtable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _prtable = value; }
        }

        /// <summary>
        /// Beinhaltet PVGEnerator-, Verbrauchs, DirektEigenverbrauch und Batterieenergie.
        /// </summary>
        public DataTable PvGeneratorEnergieUndVerbrauchTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _generatorVerbrauchPvEnergy; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _generatorVerbrauchPvEnergy = value; }
        }

        /// <summary>
        /// One row per InverterResults entry, in list order.
        /// </summary>
        public DataTable PvGeneratorenergieAlleTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _pvgeneratorenergieAlleTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _pvgeneratorenergieAlleTable = value; }
        }

        /// <summary>
        /// One row when grid-connected; after FillResultsTables in off-grid mode it has two rows:
        /// AC energy and regulated PV energy.
        /// </summary>
        public DataTable PvGeneratorenergieTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _pvgeneratorenergieTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _pvgeneratorenergieTable = value; }
        }

        public SimulationResult SpezJahresErtrag
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Generator power is multiplied by 1000 here, and CalculateSpezJahresErtrag
                // divides by 1000 again, so the AC energy is divided by the power as stored.
                // Example: a stored power of 10 divides the yearly energy by 10.
                SimulationResult result = CalculateSpezJahresErtrag(PVGeneratorenergieAC, ModelClass.Instance.PVModule.GesamtGeneratorleistung * 1000); //W
                return result;
            }
        }

        public SimulationResult VerbrauchInclWrStandBy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // With load shedding (Lastabwurf) the regulated consumption is used, otherwise the
                // raw consumption. Both branches add WrStandBy, so this reads inverter balance
                // entry 0.
                if (ModelClass.Instance.VerbrauchData.Lastabwurf.Value)
                {
                    return SimulationResult.Summe(ResultsVerbrauch.VerbrauchGeregelt, WrStandBy);
                }
                else
                    return SimulationResult.Summe(ResultsVerbrauch.Verbrauch, WrStandBy);
            }
        }

        public SimulationResult VerbrauchInclWrStandByAndBatteryLoad
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Always uses the raw Verbrauch, whatever Lastabwurf says, then adds WrStandBy and
                // the battery's grid charge.
                return SimulationResult.Summe(SimulationResult.Summe(ResultsVerbrauch.Verbrauch, WrStandBy), ResultsBattery.BatteryGridCharge);
            }
        }

        public DataTable VerbrauchTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _verbrauchTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _verbrauchTable = value; }
        }

        public List<DataTable> WrGeneratorenergieTables
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _wrgeneratorenergieTableCollection; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _wrgeneratorenergieTableCollection = value; }
        }

        public List<DataTable> WrPrTables
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _wrprtableCollection; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _wrprtableCollection = value; }
        }

        public SimulationResult WrStandBy
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                // Sign-flipped copy of the whole-system inverter self-consumption; the stored
                // balance object is not changed. Throws if EnergiebilanzResultsWrs is empty.
                return MakeResultNegative( EnergiebilanzResultsWrs.First().EB_WR3_Eigenverbrauch);
            }
        }

        public DataTable ZusatzgeneratorenergieTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _zusatzgeneratorenergieTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _zusatzgeneratorenergieTable = value; }
        }

        public DataTable SOCTable
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get { return _socTable; }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set { _socTable = value; }
        }


        #region Methods

        // Public Methods

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static SimulationResult CalculatePr(SimulationResult pvGain, SimulationResult standBy, double meteoReflexion, double meteoGlobalAufModul, double eta, double a)
        {
            // Yearly PR = (pvGain − standBy) / ((meteoGlobalAufModul − meteoReflexion) × eta × a).
            // Example: 800 − 0 over (1000 − 0) × 0.2 × 5 gives 0.8. A zero denominator is not
            // checked.
            SimulationResult simRes = new SimulationResult(Quantity.Prozent);
            simRes.YearlyValueSI = (pvGain.YearlyValueSI - standBy.YearlyValueSI) / ((meteoGlobalAufModul - meteoReflexion) * eta * a);
            // Scalar meteo inputs give no monthly split, so every month gets the yearly ratio. The
            // loop runs over pvGain's month count and assumes simRes has at least as many months.
            for (int i = 0; i < pvGain.MonthlyValuesSI.Length; i++)
            {
                simRes.MonthlyValuesSI[i] = simRes.YearlyValueSI; // unzulässig und deshalb blind
            }
            return simRes;
        }

        /// <summary>
        /// Same ratio as the scalar overload, but each month is computed from its own monthly
        /// values. The yearly ratio uses the yearly values and has no zero guard.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static SimulationResult CalculatePr(SimulationResult pvGain, SimulationResult standBy, SimulationResult meteoReflexion, SimulationResult meteoGlobalAufModul, double eta, double a)
        {
            SimulationResult simRes = new SimulationResult(Quantity.Prozent);
            simRes.YearlyValueSI = (pvGain.YearlyValueSI - standBy.YearlyValueSI) / ((meteoGlobalAufModul.YearlyValueSI - meteoReflexion.YearlyValueSI) * eta * a);
            for (int i = 0; i < pvGain.MonthlyValuesSI.Length; i++)
            {
                // A month whose denominator magnitude is below 1e-6, such as one with no
                // irradiance on the module, gets 0 instead of an infinite or NaN ratio.
                if (Math.Abs((meteoGlobalAufModul.MonthlyValuesSI[i] - meteoReflexion.MonthlyValuesSI[i]) * eta * a) < 0.000001)
                {
                    simRes.MonthlyValuesSI[i] = 0;
                }
                else
                {
                    simRes.MonthlyValuesSI[i] = (pvGain.MonthlyValuesSI[i] - standBy.MonthlyValuesSI[i]) / ((meteoGlobalAufModul.MonthlyValuesSI[i] - meteoReflexion.MonthlyValuesSI[i]) * eta * a);
                }
            }
            return simRes;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static SimulationResult CalculateSpezJahresErtrag(SimulationResult pvGain, double dcPowerInW)
        {
            // Sets only the yearly value: AC energy per kW of DC power. Example: 9000 over 10000 W
            // gives 9000 / 10 = 900. A power of 0 divides by zero and yields infinity or NaN.
            SimulationResult simRes = new SimulationResult(Quantity.Energie);
            simRes.YearlyValueSI = pvGain.YearlyValueSI / (dcPowerInW / 1000); // Umrechnung W in kW
            return simRes;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static SimulationResult MakeResultNegative(SimulationResult simResIn)
        {
            // Returns a new result with the same quantity and every value negated, leaving the
            // input unchanged. The loop bound is the input's month count.
            SimulationResult simRes = new SimulationResult(simResIn.Quantity);
            simRes.YearlyValueSI = -simResIn.YearlyValueSI;
            for(int i = 0; i<simResIn.MonthlyValuesSI.Length; i++)
            {
                simRes.MonthlyValuesSI[i] = -simResIn.MonthlyValuesSI[i];
            }
            return simRes;
        }

        /// <summary>
        /// Fügt eine Tabelle zur Datentabelle hinzu
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void FillGeneratorUndVerbrauchsTable()
        {
            // Rows carry no names, so their order is the only key to what each row holds. The
            // table is replaced on every call.
            PvGeneratorEnergieUndVerbrauchTable = NeueDatenTabelle();
            // Grid-connected: row 0 holds AC generator energy and row 1 consumption. With
            // consumption, the self-consumption rows follow, then grid purchase and feed-in,
            // giving 2, 5 or 6 rows in all.
            if (!ModelClass.Instance.SystemData.OffGrid)
            {
                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                    PVGeneratorenergieAC.MonthlyValuesInCurrentUnitSystem(0));
                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                    ResultsVerbrauch.Verbrauch.MonthlyValuesInCurrentUnitSystem(0));
                // Falls kein Verbrauch => Netzbezug, Netzeinspeisung werden nach Definition = 0 sein
                if (ModelClass.Instance.SystemData.HasConsumption)
                {
                    // A battery splits self-consumption into direct use and battery discharge, so
                    // the table gets one row more than without a battery.
                    if (ModelClass.Instance.SystemData.HasBatterySytem)
                    {
                        PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                            ResultsVerbrauch.DirekterEigenverbrauch.MonthlyValuesInCurrentUnitSystem(0));
                        PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                            ResultsBattery.BatteryDischarge.MonthlyValuesInCurrentUnitSystem(0));
                    }
                    else
                    {
                        PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                            ResultsVerbrauch.Eigenverbrauch.MonthlyValuesInCurrentUnitSystem(0));
                    }
                    PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                        ResultsVerbrauch.Netzbezug.MonthlyValuesInCurrentUnitSystem(0));
                    PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                        ResultsVerbrauch.Netzeinspeisung.MonthlyValuesInCurrentUnitSystem(0));
                }
                
            }
            else
            {
                // Off-grid: always seven rows, in order AC energy, regulated PV energy, regulated
                // consumption, cluster energy taken, cluster energy given, additional generator
                // energy and system losses.
                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                    ResultsOffGrid.PVGeneratorenergieAC.MonthlyValuesInCurrentUnitSystem(0));
                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                    ResultsOffGrid.PVGeneratorenergie_geregelt.MonthlyValuesInCurrentUnitSystem(0));

                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                    ResultsVerbrauch.VerbrauchGeregelt.MonthlyValuesInCurrentUnitSystem(0));


                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                ResultsOffGrid.ClusterEnergyTaken.MonthlyValuesInCurrentUnitSystem(0));
                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                ResultsOffGrid.ClusterEnergyGiven.MonthlyValuesInCurrentUnitSystem(0));

                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                ResultsOffGrid.Zusatzgeneratorenergie.MonthlyValuesInCurrentUnitSystem(0));
                PvGeneratorEnergieUndVerbrauchTable.Rows.Add(
                ResultsOffGrid.Systemverluste.MonthlyValuesInCurrentUnitSystem(0));

            }
        }
        /// <summary>
        /// Rebuilds all monthly result tables from the current results, each with the twelve month
        /// columns of NeueDatenTabelle. Reading PR requires the energy-balance lists to hold
        /// entries, or it throws. In off-grid mode some tables are rebuilt at the end with off-grid
        /// values.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void FillResultsTables()
        {
            #region Ergebnisse

            #region PVGeneratorenergie

            //First Table
            PvGeneratorenergieTable = NeueDatenTabelle();
            // One row with the whole-system AC energy using digits argument 0; it is replaced
            // later in off-grid mode.
            PvGeneratorenergieTable.Rows.Add(PVGeneratorenergieAC.MonthlyValuesInCurrentUnitSystem(0));
            //All WrTables
            PvGeneratorenergieAlleTable = NeueDatenTabelle();
            WrGeneratorenergieTables = new List<DataTable>();
            // Each inverter adds one row to the combined table and a one-row table of its own, so
            // WrGeneratorenergieTables[k] and row k of PvGeneratorenergieAlleTable both match
            // InverterResults[k].
            foreach (InverterResult inverterResult in InverterResults)
            {
                PvGeneratorenergieAlleTable.Rows.Add(inverterResult.PVGeneratorenergieAC.MonthlyValuesInCurrentUnitSystem(0));
                WrGeneratorenergieTables.Add(NeueDatenTabelle());
                WrGeneratorenergieTables.Last().Rows.Add(inverterResult.PVGeneratorenergieAC.MonthlyValuesInCurrentUnitSystem(0));
            }
            #endregion

            #region PR
            //First Perfomanceratio Table          
            PrTable = NeueDatenTabelle();
            //fill the first Table with Pr Values and UnitTag!!!
            PrTable.Rows.Add(PR.MonthlyValuesInCurrentUnitSystem(2));
            //Second All Perfomance ratios table
            PrAlleTable = NeueDatenTabelle();
            //Perfomance ratios Tables of WRs
            WrPrTables = new List<DataTable>();
            //fill the second Table with Pr Values! of all system inverters and Unit!!!
            foreach (InverterResult ir in InverterResults)
            {
                // PR values use digits argument 2, more than the energy rows; row k and table k
                // again match InverterResults[k].
                PrAlleTable.Rows.Add(ir.PR.MonthlyValuesInCurrentUnitSystem(2));
                WrPrTables.Add(NeueDatenTabelle());
                WrPrTables.Last().Rows.Add(ir.PR.MonthlyValuesInCurrentUnitSystem(2));
            }
            #endregion

            #region Verbrauch
            //Fill the second Tab with VerbrauchKurven
            VerbrauchTable = NeueDatenTabelle();
            // Row 0 holds raw consumption and row 1 regulated consumption, regardless of
            // Lastabwurf.
            VerbrauchTable.Rows.Add(
                ResultsVerbrauch.Verbrauch.MonthlyValuesInCurrentUnitSystem(0));
            VerbrauchTable.Rows.Add(
                ResultsVerbrauch.VerbrauchGeregelt.MonthlyValuesInCurrentUnitSystem(0));
            #endregion

            #region Modultemperatur
            // Fill the third Tab with EinstrahlAll and ModulTempAll and about ModuleAnzahl Tabs with ModulEinstr and Te
            //Modtemp
            ModultemperaturAlleTable = NeueDatenTabelle();
            // Outside temperature comes first, so module m sits in row m + 1; temperatures use
            // digits argument 1.
            ModultemperaturAlleTable.Rows.Add(ResultsMeteo.Aussentemperatur.MonthlyValuesInCurrentUnitSystem(1));
            foreach (PVModuleResult pm in ResultsPVModule)
            {               
               ModultemperaturAlleTable.Rows.Add(pm.Modultemperatur.MonthlyValuesInCurrentUnitSystem(1));
            }
            //Einstr
            ModulEinstrahlungAlleTable = NeueDatenTabelle();
            // Irradiation uses the same layout: horizontal global irradiation in row 0, then each
            // module's tilted irradiation.
            ModulEinstrahlungAlleTable.Rows.Add(ResultsMeteo.EinstrahlungHor.MonthlyValuesInCurrentUnitSystem(0));
            foreach (PVModuleResult pm in ResultsPVModule)
            {
                ModulEinstrahlungAlleTable.Rows.Add(pm.EinstrahlungGeneigt.MonthlyValuesInCurrentUnitSystem(0));
            }
            //single Tables
            ModulTemperaturTables = new List<DataTable>();
            ModulEinstrahlungTables = new List<DataTable>();
            // For each module, builds a two-row temperature table (outside, module) and a
            // three-row irradiation table (horizontal, before shading and reflection, actual
            // tilted), both in ResultsPVModule order.
            foreach (PVModuleResult pm in ResultsPVModule)
            {
                DataTable modTempTab = NeueDatenTabelle();
                modTempTab.Rows.Add(ResultsMeteo.Aussentemperatur.MonthlyValuesInCurrentUnitSystem(1));
                modTempTab.Rows.Add(pm.Modultemperatur.MonthlyValuesInCurrentUnitSystem(1));
                this.ModulTemperaturTables.Add(modTempTab);
                DataTable einstModTab = NeueDatenTabelle();
                einstModTab.Rows.Add(ResultsMeteo.EinstrahlungHor.MonthlyValuesInCurrentUnitSystem(0));
                einstModTab.Rows.Add(pm.EinstrahlungGeneigtOhneVerschattungUndReflexion.MonthlyValuesInCurrentUnitSystem(0));
                einstModTab.Rows.Add(pm.EinstrahlungGeneigt.MonthlyValuesInCurrentUnitSystem(0));
                this.ModulEinstrahlungTables.Add(einstModTab);                
            }
            #endregion

            #region Energiebilanztables
            // Created with columns only; no rows are added here.
            this.EnergieBilanzTable = NeueDatenTabelle();
            #endregion

            #region OffGrid Energiebilanztables
            // Outside off-grid mode, ClusterEnergyTable, ZusatzgeneratorenergieTable and
            // ClusterTables are not touched and keep their earlier values, which are null after
            // construction.
            if (ModelClass.Instance.SystemData.OffGrid)
            {
                // Replaces the grid-connected table built above with two rows: off-grid AC energy
                // and regulated PV energy.
                PvGeneratorenergieTable = NeueDatenTabelle();
                PvGeneratorenergieTable.Rows.Add(ResultsOffGrid.PVGeneratorenergieAC.MonthlyValuesInCurrentUnitSystem(0));
                PvGeneratorenergieTable.Rows.Add(ResultsOffGrid.PVGeneratorenergie_geregelt.MonthlyValuesInCurrentUnitSystem(0));

                ClusterEnergyTable = NeueDatenTabelle(); 
                // Row 0 holds energy given to the cluster and row 1 energy taken;
                // FillGeneratorUndVerbrauchsTable uses the opposite order.
                ClusterEnergyTable.Rows.Add(ResultsOffGrid.ClusterEnergyGiven.MonthlyValuesInCurrentUnitSystem(0));
                ClusterEnergyTable.Rows.Add(ResultsOffGrid.ClusterEnergyTaken.MonthlyValuesInCurrentUnitSystem(0));

                ZusatzgeneratorenergieTable = NeueDatenTabelle();
                ZusatzgeneratorenergieTable.Rows.Add(ResultsOffGrid.Zusatzgeneratorenergie.MonthlyValuesInCurrentUnitSystem(0));

                // One single-row SOC table per ClusterResults entry, in list order.
                ClusterTables = new List<DataTable>();
                foreach (var clusterResult in ClusterResults)
                {
                    ClusterTables.Add(NeueDatenTabelle());
                    ClusterTables.Last().Rows.Add(clusterResult.SOC.MonthlyValuesInCurrentUnitSystem(0));
                }
            }
            #endregion
             
            #region Batteriestate of charge Tabelle
            // Always recreated. With a battery it gets two rows, Soc then Soc10, using digits
            // argument 3.
            SOCTable = NeueDatenTabelle();
            if (ModelClass.Instance.SystemData.HasBatterySytem)
            {
                SOCTable.Rows.Add(ResultsBattery.Soc.MonthlyValuesInCurrentUnitSystem(3));
                SOCTable.Rows.Add(ResultsBattery.Soc10.MonthlyValuesInCurrentUnitSystem(3));
            }
            #endregion
            #endregion
        }

        /// <summary>
        /// Füllt die Energiebilanzergebnistabelle mit ergebnissen.
        /// </summary>
        /// <returns>Erster Index Zeilennr, zweiter Index Zelleninhalt</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public List<List<List<string[]>>> GenerateEnergieBilanzTable(bool isResultLogger)
        {
            // Digits given to the row builders: 1 for absolute rows (the meteoDigits slot) and 2
            // for share rows (the othersDigits slot).
            int decimalsSmallest = 1;
            int decimalsBiggest = 2;

            // Index 0 selects the section (meteo, PV, inverter), index 1 the balance object (0 =
            // whole system) and index 2 the line item. Each string array holds name, value, unit
            // and share text.
            List<List<List<string[]>>> returntable = new List<List<List<string[]>>>();

            // Edit ist noetig, da initialisierung in Konstruktor nicht durchgeführt wird!
            if (EnergiebilanzResultsPVFields.Count.Equals(0))
            {
                // Only the PV-field list is checked; when it is empty, all three balance lists are
                // rebuilt with fresh objects. If it has entries but the inverter or Verschaltung
                // list is empty, the section builders fail on results[0][0].
                InitializeEnergieBilanzresultTypes();
            }

            #region Anzahl abhängig Zeilen holen / Erstellung Namensliste
            
            // isResultLogger selects fixed German labels instead of resource texts. The three
            // sections are built independently and appended in this order.
            List<List<string[]>> meteo = MakeMeteoEBStructureList(decimalsSmallest, decimalsBiggest, isResultLogger);
            List<List<string[]>> pvfields = MakePVEBStructureList(decimalsSmallest, decimalsBiggest, isResultLogger);
            // all data per WR summarized   
            List<List<string[]>> wrs = MakeWREBStructureList(decimalsSmallest, decimalsBiggest, isResultLogger);
            #endregion

            returntable.Add(meteo);
            returntable.Add(pvfields);
            returntable.Add(wrs);

            return returntable;
        }

        /// <summary>
        /// Legt die Energiebilanzobjekte für die Gesamtanlage und die einzelnen Modulfelder, Verschaltungen und Wechselrichter an
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void InitializeEnergieBilanzresultTypes()
        {
            // The balance is split per module field, tracker and inverter only when
            // VerschaltungsGetter.MoreThanMaxWR() is false; otherwise each list holds only the
            // whole-system entry.
            bool splitByVerschaltungs = !VerschaltungsGetter.MoreThanMaxWR();
            List<PvSystem> verschaltung = null;
            if (splitByVerschaltungs)
            {
                // Bestimme Verschachtelung
                verschaltung = VerschaltungsGetter.GetVerschaltung();
            }

            // Create objects for all lines with datas

            // Meteo are the same in all time window
            EnergiebilanzResultsPVFields.Clear();
            // Lists are cleared first so repeated calls do not pile up entries; entry 0 is always
            // the whole-system total.
            EnergiebilanzResultsPVFields.Add(new EnergiebilanzResultsPVFeld());
            if (splitByVerschaltungs)
            {
                // for each PVField a row
                foreach (var moduleArea in ModelClass.Instance.PVModule.Modulfelder)
                {
                    // One entry per module field, in Modulfelder order.
                    EnergiebilanzResultsPVFields.Add(new EnergiebilanzResultsPVFeld());
                }
            }
            // Verschaltungen have less data than PVModulArea
            EnergiebilanzResultsVerschaltungen.Clear();
            EnergiebilanzResultsVerschaltungen.Add(new EnergiebilanzResultsVerschaltung());
            if (splitByVerschaltungs)
            {
                foreach (PvSystem vs in verschaltung)
                {                    
                    foreach (WrObj wro in vs)
                    {
                        // for each MPP with data
                        foreach (var mppTracker in wro.MppListe)
                        {
                            // Free MPP trackers get no entry, so the count equals the occupied
                            // trackers across all inverter objects. Example: two systems with two
                            // inverters each and three trackers, one of them free, give 1 + 2 × 2
                            // × 2 = 9 entries.
                            if (mppTracker.IsFree) { /* no new object */}
                            else
                                EnergiebilanzResultsVerschaltungen.Add(new EnergiebilanzResultsVerschaltung());
                        }
                        
                    }
                   
                }
            }

            // WRs allow only one total value
            EnergiebilanzResultsWrs.Clear();
            EnergiebilanzResultsWrs.Add(new EnergiebilanzResultsWr());
            if (splitByVerschaltungs)
            {
                foreach (PvSystem vs in verschaltung)
                { 
                    foreach (WrObj wro in vs)
                    {
                        // One entry per inverter object across all systems; the example above
                        // gives 1 + 4 = 5 entries. This method only creates the objects and
                        // assigns them no values.
                        EnergiebilanzResultsWrs.Add(new EnergiebilanzResultsWr());                       
                    }
                  
                }
            }

        }
    
        /// <summary>
        /// Erstellt einen Datensatz und  die Zeile muetead gefuellt Meteo
        /// </summary>
        /// <param name="meteoResults"></param>
        ///  <param name="sumYear"></param>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double CreateMeteoEBRow(string meteoKey, List<string[]> liste, List<List<SimulationResult>> meteoResults, List<string> nameList, int i, int row, double sumYear, int meteoDigits, int othersDigits, string unit)
        {
            // Serves all three sections despite its name. Absolute rows (per CheckIfBiggerNumbers)
            // use meteoDigits and show no share. Other rows use othersDigits and show their value
            // as a share of sumYear, the caller's running sum of the preceding items.
            bool bigNumbers = CheckIfBiggerNumbers(meteoKey, i);
            int digits = bigNumbers ? meteoDigits : othersDigits;
            // The displayed value and the share use values rounded to digits. The return value
            // keeps 6 decimals, so the caller's running sum carries less rounding error.
            double wertFl = meteoResults[i][row].ValueInCurrentUnitSystemAsDouble(digits);
            string wert = meteoResults[i][row].ValueInCurrentUnitSystem(digits);
            string nameBuilder = nameList[i];
            string name = nameBuilder;

            String relation = String.Empty;
            // Only for key Energiebilanz.MeteoEinstrahlung and item 2 is the label treated as a
            // format pattern. Its placeholder gets 1 plus the item's share, converted with
            // Unit.Prozent and rounded to 2 decimals. Example: a share of 0.15 gives 1.15 before
            // conversion.
            if (meteoKey.Equals(Energiebilanz.MeteoEinstrahlung) && i.Equals(2))
                name = String.Format(nameBuilder, (1 + GetRelationAdditionalDigitsPercent(wertFl, sumYear, digits)).ConvertSIValueToCustomValue(Unit.Prozent).Round(2));
            // Example: a value of −20 against a running sum of 1000 with 2 digits gives a ratio of
            // −0.02, which is passed to the percent format.
            relation = bigNumbers ? "" : FormatSmallDecimalString(wertFl, sumYear, digits);
            liste.Add(new string[] { name, wert, unit, relation });
            return meteoResults[i][row].ValueInCurrentUnitSystemAsDouble(6);
        }

        /// <summary>
        /// Berechnet für eine Zeile beliebige Ergebnisse
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double CreateSingleEBRow(string meteoKey, List<string[]> liste, double[] results, List<string> nameList, int i, double sumYear, int meteoDigits, int othersDigits, string unit)
        {
            // Same row logic as CreateMeteoEBRow, but on a plain double array. The value is
            // rounded to digits for display and share, formatted by StringFormat, and the
            // unrounded value is returned.
            bool bigNumbers = CheckIfBiggerNumbers(meteoKey, i);
            int digits = bigNumbers ? meteoDigits : othersDigits;
            double wertFl = results[i].Round(digits);
            string nameBuilder = nameList[i];
            string name = nameBuilder;

            String relation = String.Empty;
            if (meteoKey.Equals(Energiebilanz.MeteoEinstrahlung) && i.Equals(2))
                name = String.Format(nameBuilder, (1 + GetRelationAdditionalDigitsPercent(wertFl, sumYear, digits)).ConvertSIValueToCustomValue(Unit.Prozent).Round(2));
            relation = bigNumbers ? "" : FormatSmallDecimalString(wertFl, sumYear, digits);

            liste.Add(new string[] { name, StringFormat(wertFl, digits), unit, relation });

            return results[i];
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private String StringFormat(double a, int digits)
        {
            string precString = ResultFormatString;
            for (int i = 0; i < digits; i++)
            {
                precString += ResultFormatDigit;
            }
            precString += ResultPostSum;
            // The pattern applied joins ResultFormatStringFirstPart, the digit count as text (e.g.
            // "2") and ResultFormatStringSecondPart; it replaces the string built in the loop
            // above.
            precString = ResultFormatStringFirstPart + digits + ResultFormatStringSecondPart;

            return string.Format(precString, a); 
        }

        /// <summary>
        /// Erstellt die Zeilen der Energiebilanz für Meteo
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<List<string[]>> MakeMeteoEBStructureList(int decimalsSmallest, int decimalsBiggest, bool isResultLogger)
        {
            // meteoResults holds six line items, each with one entry per PV-field balance object,
            // so the outer loop walks the objects and the inner loop walks the items.
            List<List<string[]>> meteoC = new List<List<string[]>>();
            List<List<string[]>> meteoUnsorted = new List<List<string[]>>();

            // have to be holded to repeat in table lines
            List<List<SimulationResult>> meteoResults = MakeMeteoEBStructureList();
            // uses NameListament to create names!
            List<string> nameListMeteo = GenerateMeteoNameList(isResultLogger);

            // cols
            string dualNumber = meteoResults[0][0].UnitNameInCurrentUnitSystem;

            // The unit name read just above from the first item of the first object labels every
            // row of this section. resultRows keeps each item's value for the current object, and
            // sumRow grows by each item, so item i is shared against the total of items 0 to i−1.
            double[] resultRows = new double[meteoResults.Count];
            resultRows.Initialize();
            double sumRow = 0;
            for (int row = 0; row < meteoResults[0].Count; row++)
            {
                List<string[]> single = new List<string[]>();
                for (int i = 0; i < meteoResults.Count; i++)
                {
                    resultRows[i] = CreateMeteoEBRow(Energiebilanz.MeteoTitleRow, single, meteoResults, nameListMeteo, i, row, sumRow, decimalsSmallest, decimalsBiggest, dualNumber);
                    sumRow += resultRows[i];
                }
                // Reset so each balance object starts its own running sum. Example: with
                // horizontal irradiation 1000, a following −10 shows as a share of 1000, and the
                // item after it as a share of 990.
                sumRow = 0;
                meteoUnsorted.Add(single);
            }
            // sort table Dims: col,row
            foreach (List<string[]> single in meteoUnsorted)
            {
                // Copies each object's row list into the result in the same order; no reordering
                // takes place.
                List<string[]> trows = single;
                meteoC.Add(trows);
            }
            return meteoC;
        }

        /// <summary>
        /// Erstellt die Zeilen der Energiebilanz für die PV-Felder
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<List<string[]>> MakePVEBStructureList(int decimalsSmallest, int decimalsBiggest, bool isResultLogger)
        {
            List<List<string[]>> modulC = new List<List<string[]>>();
            List<List<string[]>> modulUnsorted = new List<List<string[]>>();

            // have to be holded to repeat in table lines
            List<List<SimulationResult>> results = MakePVModulEBStructureList();
            // uses NameListament to create names!
            List<string> nameList = GeneratePVModulNameList(isResultLogger);
            // cols and rows swaped => the multi Results
            //  called array of m anzahl rows len = n anzahl col

            // m rows
            double[] resultRows = new double[results.Count];
            // Nineteen line items, each with one entry per Verschaltung balance object; items and
            // labels share index positions.
            resultRows.Initialize();

            double sumRow = 0;

            // n cols
            double[] resultCols = new double[results.Count];
            resultCols.Initialize();

            // The unit of the first result labels all rows of the section; results[0][0] requires
            // at least one Verschaltung entry.
            string dualNumber = results[0][0].UnitNameInCurrentUnitSystem;

            // go throught one col each step
            for (int row = 0; row < results[0].Count; row++)
            {
                List<string[]> single = new List<string[]>();

                for (int i = 0; i < results.Count; i++)
                {
                    // Absolute items 0, 3, 12 and 18 reset the running sum before they are added,
                    // so each starts a new base. Later loss items are shared against that item
                    // plus the items after it.
                    if (CheckIfBiggerNumbers(Energiebilanz.EnergiebilanzTitelPvFelder, i))
                    {
                        sumRow = 0;
                    }
                    // Without 3D, the 3D module-shading item produces no row, so that object's row
                    // list is one shorter and later items move up one position. In result-logger
                    // mode nameList holds literal labels, so these IndexOf lookups of resource
                    // texts match only where a resource equals its literal; with -1 no item is
                    // skipped.
                    if (i.Equals(nameList.IndexOf(Resources.RS_EB_PV4_3D_Modulabschattung)) && !ModelClass.Instance.SystemData.Has3D)
                    {
                        // hier würde "nichts" gefüllt werden!
                    }
                    else
                    {
                        // With total-loss cabling (IsGesamtverlust), the string and DC cabling
                        // items are dropped; continue also leaves sumRow unchanged for them.
                        if ((i.Equals(nameList.IndexOf(Resources.RS_EB_PV9_Stringverkabelung))
                            || i.Equals(nameList.IndexOf(Resources.RS_EB_PV10_VerkabelungDC)))
                            && ModelClass.Instance.ACNetz.IsGesamtverlust)
                        {
                            continue;
                        }
                        // DC cabling is also dropped when the plant has neither a GAK nor a
                        // T-plug.
                        if (i.Equals(nameList.IndexOf(Resources.RS_EB_PV10_VerkabelungDC))
                            && !ModelClass.Instance.KabelData.GAKinAnlage
                            && !ModelClass.Instance.KabelData.TSteckerinAnlage)
                        {
                            continue;
                        }
                        // Calc names etc
                        resultRows[i] = CreateMeteoEBRow(Energiebilanz.EnergiebilanzTitelPvFelder, single, results, nameList, i, row, sumRow, decimalsSmallest, decimalsBiggest, dualNumber);
                        // count up
                        sumRow += resultRows[i];
                        resultCols[i] += resultRows[i];

                    }                   
                }
                modulUnsorted.Add(single);
            }
            // sort table: cols - rows
            foreach (List<string[]> single in modulUnsorted)
            {
                // Copied through unchanged, as in the meteo section.
                List<string[]> trows = single;
                modulC.Add(trows);
            }
            return modulC;
        }

        /// <summary>
        /// Erstellt die Zeilen der Energiebilanz für die Wechselrichter
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<List<string[]>> MakeWREBStructureList(int decimalsSmallest, int decimalsBiggest, bool isResultLogger)
        {

            List<List<string[]>> wrC = new List<List<string[]>>();
            List<List<string[]>> wrUnsorted = new List<List<string[]>>();

            // have to be holded to repeat in table lines
            List<List<SimulationResult>> results = MakeWRsEBStructureList();
            // uses NameListament to create names!
            List<string> nameList = GenerateWRsNameList(isResultLogger);
            // cols and rows swaped => the multi Results
            //  called array of m anzahl rows len = n anzahl col
            double[] resultRows = new double[results.Count];
            // Eight inverter line items, each with one entry per inverter balance object.
            resultRows.Initialize();
            double[] resultCols = new double[results.Count];
            resultCols.Initialize();

            double sumRow = 0;
            // results[0][0] requires at least one inverter entry; its unit name labels every row.
            string dualNumber = results[0][0].UnitNameInCurrentUnitSystem;
            for (int row = 0; row < results[0].Count; row++)
            {
                List<string[]> single = new List<string[]>();
                // Reset per object only. Unlike the PV section, the absolute items 6 and 7 do not
                // restart the sum, but they show no share.
                sumRow = 0;
                for (int i = 0; i < results.Count; i++)
                {
                    resultRows[i] = CreateMeteoEBRow(Energiebilanz.EnergiebilanzTitelWRs, single, results, nameList, i, row, sumRow, decimalsSmallest, decimalsBiggest, dualNumber);
                    sumRow += resultRows[i];
                    resultCols[i] += resultRows[i];
                }
                wrUnsorted.Add(single);
            }
            // sort table cols - rows
            foreach (List<string[]> single in wrUnsorted)
            {
                List<string[]> trows = single;
                wrC.Add(trows);
            }
            return wrC;
        }
        
        /// <summary>
        /// Creates a new Datestable
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private DataTable NeueDatenTabelle1()
        {
            // Builds 168 double columns named "0" to "167", unlike the twelve month columns of
            // NeueDatenTabelle.
            DataTable table = new DataTable();
            for (int i = 0; i < 168; i++)
            {
                table.Columns.Add(i.ToString(), typeof(double));
            }
            table.Rows.Clear();

            return table;
        }

        /// <summary>
        /// Creates the name list, for results or for the result logger
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<string> GenerateMeteoNameList(bool isResultLogger)
        {
            // Position k names meteo item k, so the order and count (six) must match
            // MakeMeteoEBStructureList and CheckIfBiggerNumbers.
            if (!isResultLogger)
            {
                // With 3D, the label of item 3 names diffuse shading; the data still comes from
                // EB_Meteo3_Verschattung.
                string decved = ModelClass.Instance.SystemData.Has3D ? Resources.RS_EB_Meteo3A_AbschattungDiffus : Resources.RS_EB_Meteo3_Verschattung;
                List<string> nameList = new List<string>
                {                
                Resources.RS_EB_Meteo0_GlobalstrahlungHorizontal,
                Resources.RS_EB_Meteo1_AbweichungVomStandardspektrum,
                Resources.RS_EB_Meteo2_Aufständerung,
                decved,
                Resources.RS_EB_Meteo4_Reflexion,
                Resources.RS_EB_Meteo5_GlobalstrahlungAufModul
                };

                return nameList;
            }
            else
            {
                // Logger labels are fixed texts, not resource lookups, and sit in the same six
                // positions.
                string decved = ModelClass.Instance.SystemData.Has3D ? "3D.Diffus_Diffuse" : "Verschattung";
                List<string> nameList = new List<string>
                {                
                    "Horizontale Globalstrahlung",
                    "Abweichung vom Standardspektrum",
                    "Aufständerung",
                    decved,
                    "Reflexion an Modul",
                    "Auf Modul auftreffende Globalstrahlung"
                };
                return nameList;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<List<SimulationResult>> MakeMeteoEBStructureList()
        {
            // Builds one list per line item in label order, each holding that item for every
            // PV-field balance object; Last() always refers to the list just added.
            List<List<SimulationResult>> resultList = new List<List<SimulationResult>>
            {
            // init structure object
            new List<SimulationResult>()
            };
            // foraech row same data order
            foreach (EnergiebilanzResultsPVFeld result in this.EnergiebilanzResultsPVFields)
            {
                resultList.Last().Add(result.EB_Meteo0_GlobalstrahlungHorizontal);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsPVFeld result in this.EnergiebilanzResultsPVFields)
            {
                resultList.Last().Add(result.EB_Meteo1_AbweichungVomStandardspektrum);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsPVFeld result in this.EnergiebilanzResultsPVFields)
            {
                resultList.Last().Add(result.EB_Meteo2_Aufständerung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsPVFeld result in this.EnergiebilanzResultsPVFields)
            {
                resultList.Last().Add(result.EB_Meteo3_Verschattung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsPVFeld result in this.EnergiebilanzResultsPVFields)
            {
                resultList.Last().Add(result.EB_Meteo4_Reflexion);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsPVFeld result in this.EnergiebilanzResultsPVFields)
            {
                resultList.Last().Add(result.EB_Meteo5_GlobalstrahlungAufModul);
            }

            return resultList;
        }

        /// <summary>
        /// Creates the name list, for results or for the result logger
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<string> GeneratePVModulNameList(bool isResultLogger)
        {
            if (!isResultLogger)
            {
                // Nineteen labels whose positions must match MakePVModulEBStructureList;
                // MakePVEBStructureList finds the 3D and cabling items by IndexOf on these texts.
                List<string> nameList = new List<string>
                {             
                Resources.RS_EB_PV0_PVGlobalstrahlung,
                Resources.RS_EB_PV1_Verschmutzung,
                Resources.RS_EB_PV2_STCKonversion,
                Resources.RS_EB_PV3_PVNennenergie,
                Resources.RS_EB_PV4_3D_Modulabschattung,
                Resources.RS_EB_PV4_Teillast,
                Resources.RS_EB_PV5_Temperatur,
                Resources.RS_EB_PV6_DiodenVerluste,
                Resources.RS_EB_PV7_MismatchUser,
                Resources.RS_EB_PV8_MismatchVerschaltung,
                Resources.RS_EB_PV9_Stringverkabelung,
                Resources.RS_EB_PV10_VerkabelungDC,
                Resources.RS_EB_PV11_MöglichePVEnergie,
                Resources.RS_EB_PV12_AbregelungU,
                Resources.RS_EB_PV13_AbregelungI,
                Resources.RS_EB_PV14_AbregelungPDC,
                Resources.RS_EB_PV15_AbregelungPAC,
                Resources.RS_EB_PV16_MPPAnpassung,
                Resources.RS_EB_PV17_ErzeugtePVEnergie,

                };
                return nameList;
            }
            else
            {
                // Logger labels in the same nineteen positions as the resource list.
                List<string> nameList = new List<string>
                { // first simulation part
                    "PV Globalstrahlung",
                    "Verschmutzung",
                    "STC-Konversion",
                    "Verluste durch PV-Nennleistung",
                    "3D - DC Abschattung Modul",
                    "Verluste durch Teillastverhalten",
                    "Temperaturabweichung",
                    "Dioden-Verluste",
                    "Mismatch durch Modulqualität",
                    "Mismatch aufgrund des Verschaltungskonzepts",
                    "Verluste durch Leitungswiederstand im Strang",
                    "Verluste durch Leitungswiederstand in DC-Zuleitungen",
                    "Mögliche PV Energie",
                    // second loss part        
                    "Überspannungsabregelung",
                    "Überstromabregelung",
                    "Leistungsabregelung DC",
                    "Leistungsabregelung AC",
                    "Nachführungsverluste",
                    "Nutzbare PV Energie",   
                };
                return nameList;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<List<SimulationResult>> MakeWRsEBStructureList()
        {
            // Eight lists in label order: input, voltage deviation, DC/AC, self-consumption, extra
            // curtailment, AC cabling, AC PV energy and fed-in energy. PR and WrStandBy read items
            // 3 and 6 of object 0, and PVGeneratorenergieAC reads item 7, directly from the
            // balance.
            List<List<SimulationResult>> resultList = new List<List<SimulationResult>>
            {
            // init structure object
            new List<SimulationResult>()
            };
            // foraech row same data order
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR0_EingangsEnergie);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR1_AbweichungUzuUnenn);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR2_DCAC);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR3_Eigenverbrauch);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR3_ZusätzlicheAbregelung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR4_VerkabelungAC);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR5_PVEnergieAC);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsWr result in this.EnergiebilanzResultsWrs)
            {
                resultList.Last().Add(result.EB_WR6_EingespeisteEnergie);
            }

            return resultList;
        }

        /// <summary>
        /// Creates the name list, for results or for the result logger
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<string> GenerateWRsNameList(bool isResultLogger)
        { 
            if (!isResultLogger)
            {
                // Item 7's label names PV generator energy when there is consumption or a battery,
                // and grid feed-in otherwise.
                string result = (ModelClass.Instance.SystemData.HasConsumption || ModelClass.Instance.SystemData.HasBatterySytem) ?
                Resources.RS_PVGeneratorEnergie : Resources.RS_Netzeinspeisung;

                // The two resource lists differ only at item 5: total cabling loss with
                // IsGesamtverlust, AC cabling otherwise.
                if (ModelClass.Instance.ACNetz.IsGesamtverlust)
                {
 
                    List<string> nameList = new List<string>
                    {          
                    Resources.RS_EB_WR0_EingangsEnergie,
                    Resources.RS_EB_WR1_AbweichungUzuUnenn,
                    Resources.RS_EB_WR2_DCAC,
                    Resources.RS_Stand_By_Verbrauch,
                    Resources.RS_EB_WR3_ZusätzlicheAbregelung,
                    Resources.RS_EB_WR4_Alternativ_VerkabelungGesamt,     
                    Resources.RS_EB_WR5_EingespeisteEnergie,
                    result,
                    };
                    return nameList;
                }
                else
                {
                    List<string> nameList = new List<string>
                    {          
                    Resources.RS_EB_WR0_EingangsEnergie,
                    Resources.RS_EB_WR1_AbweichungUzuUnenn,
                    Resources.RS_EB_WR2_DCAC,
                    Resources.RS_Stand_By_Verbrauch,
                    Resources.RS_EB_WR3_ZusätzlicheAbregelung,
                    Resources.RS_EB_WR4_VerkabelungAC,
                    Resources.RS_EB_WR5_EingespeisteEnergie,
                    result,
                    };
                    return nameList;
                }

            }
            else   
            {
                string result = (ModelClass.Instance.SystemData.HasConsumption || ModelClass.Instance.SystemData.HasBatterySytem) ?
                    "Abgegebene Energie" : "Netzeinspeisung";

                // In logger mode both branches build the same eight labels.
                if (ModelClass.Instance.ACNetz.IsGesamtverlust)
                {
                     List<string> nameList = new List<string>
                    { // first simulation part
                        "Wechselrichtereingang",
                        "Abweichung der PV-Spannung von der Nennspannung",
                        "DC/AC Konversion",
                        "Wechselrichtereigenverbrauch",
                        "Leistungsabregelung wegen Überlastung",       
                        "Verluste durch Wechselrichterverkabelung",
                        "Eingespeiste Energie",
                        result,
                    };
                    return nameList;
                }
                else
                {
                    List<string> nameList = new List<string>
                    { // first simulation part
                        "Wechselrichtereingang",
                        "Abweichung der PV-Spannung von der Nennspannung",
                        "DC/AC Konversion",
                        "Wechselrichtereigenverbrauch",
                        "Leistungsabregelung wegen Überlastung",       
                        "Verluste durch Wechselrichterverkabelung",      
                        "Eingespeiste Energie",
                        result,
                    };
                    return nameList;
                }
            }
        }


        /// <summary>
        /// Creates a new Datestable
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private DataTable NeueDatenTabelle()
        {
            // Twelve double columns named by the localized month resources. Every monthly table in
            // this class is built here, and Rows.Add fills the cells by column position in month
            // order.
            DataTable table = new DataTable();
            table.Columns.Add(Resources.RS_Jan, typeof(double));
            table.Columns.Add(Resources.RS_Feb, typeof(double));
            table.Columns.Add(Resources.RS_Mar, typeof(double));
            table.Columns.Add(Resources.RS_Apr, typeof(double));
            table.Columns.Add(Resources.RS_Mai, typeof(double));
            table.Columns.Add(Resources.RS_Jun, typeof(double));
            table.Columns.Add(Resources.RS_Jul, typeof(double));
            table.Columns.Add(Resources.RS_Aug, typeof(double));
            table.Columns.Add(Resources.RS_Sep, typeof(double));
            table.Columns.Add(Resources.RS_Okt, typeof(double));
            table.Columns.Add(Resources.RS_Nov, typeof(double));
            table.Columns.Add(Resources.RS_Dez, typeof(double));
            table.Rows.Clear();
            return table;
        }

        /// <summary>
        /// Sammelt die Energiebilanzergebnisse aller Verschaltungen, je Zeile eine Liste
        /// </summary>
        /// <returns></returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private List<List<SimulationResult>> MakePVModulEBStructureList()
        {
            // Same pattern as the meteo builder, over EnergiebilanzResultsVerschaltungen. Both the
            // 3D shading and partial-load items are collected, and MakePVEBStructureList decides
            // which of them to show.
            List<List<SimulationResult>> resultList = new List<List<SimulationResult>>();
            //init structure object
            resultList.Add(new List<SimulationResult>());
            // foraech row same data order
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV0_PVGlobalstrahlung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV1_Verschmutzung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV2_STCKonversion);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV3_PVNennenergie);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV4_3D_Modulabschattung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV4_Teillast);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV5_Temperatur);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV6_DiodenVerluste);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV7_MismatchUser);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV8_MismatchVerschaltung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV9_Stringverkabelung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV10_VerkabelungDC);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV11_MöglichePVEnergie);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV12_AbregelungU);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV13_AbregelungI);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV14_AbregelungPDC);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV15_AbregelungPAC);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV16_MPPAnpassung);
            }
            resultList.Add(new List<SimulationResult>());
            foreach (EnergiebilanzResultsVerschaltung result in this.EnergiebilanzResultsVerschaltungen)
            {
                resultList.Last().Add(result.EB_PV17_ErzeugtePVEnergie);
            }

            return resultList;
        }

        /// <summary>
        /// Returns the ratio a / b rounded to digits + 2 decimals, so that digits decimals remain
        /// after conversion to percent. Example: 0.012345 with digits 2 gives 0.0123. A b of 0
        /// gives infinity or NaN before rounding.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private double GetRelationAdditionalDigitsPercent(double a, double b, int digits)
        {
            // Vorsicht! Dies ist der um 2 stellen mehr gerechnete wert
            return (a / b).Round(digits + 2);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private String FormatSmallDecimalString(double a, double b, int digits)
        {
            // The pattern is ResultStringPercentFormatStringStart, one ResultFormatDigit per
            // digit, then ResultStringPercentFormatStringEnd, so digits 2 puts in two digit
            // placeholders. It is applied to the rounded ratio.
            double rel = GetRelationAdditionalDigitsPercent(a, b, digits);
            String precString = ResultStringPercentFormatStringStart;
            for (int i = 0; i < digits; i++)
            {
                precString += ResultFormatDigit;
            }
            precString += ResultStringPercentFormatStringEnd;

            string result = string.Format(precString, rel);

            return result;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private Boolean CheckIfBiggerNumbers(string meteoKey, int col)
        {
            // Marks the absolute rows of each section: meteo items 0 and 5, PV items 0, 3, 12 and
            // 18, and inverter items 0, 6 and 7. These positions must follow the name and result
            // lists. An unknown key treats every row as absolute, so no shares are shown.
            switch (meteoKey)
            {
                case Energiebilanz.MeteoTitleRow:
                    if (col.Equals(0) || col.Equals(5)) return true;
                    else return false;
                case Energiebilanz.EnergiebilanzTitelPvFelder:
                    if (col.Equals(0) || col.Equals(3) || col.Equals(12) || col.Equals(18)) return true;
                    else return false;
                case Energiebilanz.EnergiebilanzTitelWRs:
                    if (col.Equals(0) || col.Equals(6) || col.Equals(7)) return true;
                    else return false;
                default:
                    return true;
            }
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private SimulationResult Avg(List<SimulationResult> results)
        {
            // Sums the inputs, then divides by the count. The result comes from the default
            // constructor, so callers set its quantity. An empty list divides 0 by 0 and gives
            // NaN. Monthly sums run over each input's length and assume the result has that many
            // months.
            SimulationResult avgResult = new SimulationResult();
            foreach (SimulationResult simRes in results)
            {
                avgResult.YearlyValueSI += simRes.YearlyValueSI;
                for (int i = 0; i < simRes.MonthlyValuesSI.Length; i++)
                {
                    avgResult.MonthlyValuesSI[i] += simRes.MonthlyValuesSI[i];
                }
            }
            avgResult.YearlyValueSI /= results.Count;
            for (int i = 0; i < avgResult.MonthlyValuesSI.Length; i++)
            {
                avgResult.MonthlyValuesSI[i] /= results.Count;
            }
            return avgResult;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private SimulationResult Sum(List<SimulationResult> results)
        {
            // Same accumulation as Avg without the division; an empty list returns the fresh
            // result unchanged.
            SimulationResult avgResult = new SimulationResult();
            foreach (SimulationResult simRes in results)
            {
                avgResult.YearlyValueSI += simRes.YearlyValueSI;
                for (int i = 0; i < simRes.MonthlyValuesSI.Length; i++)
                {
                    avgResult.MonthlyValuesSI[i] += simRes.MonthlyValuesSI[i];
                }
            }
            return avgResult;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private SimulationResult AvgWithFactors(List<SimulationResult> results, List<double> factors)
        {
            // Weighted mean: each value is multiplied by the factor at the same position, and the
            // total is divided by the sum of all factors. Example: 10 and 20 with factors 1 and 3
            // give (10 + 60) / 4 = 17.5. Fewer factors than results throws, and extra factors only
            // enlarge the divisor.
            SimulationResult avgResult = new SimulationResult();
            int outerCounter = 0;
            foreach (SimulationResult simRes in results)
            {
                avgResult.YearlyValueSI += simRes.YearlyValueSI * factors[outerCounter];
                for (int i = 0; i < simRes.MonthlyValuesSI.Length; i++)
                {
                    avgResult.MonthlyValuesSI[i] += simRes.MonthlyValuesSI[i] * factors[outerCounter];
                }
                outerCounter++;
            }
            // A factor sum of 0 gives infinity or NaN.
            avgResult.YearlyValueSI /= factors.Sum();
            for (int i = 0; i < avgResult.MonthlyValuesSI.Length; i++)
            {
                avgResult.MonthlyValuesSI[i] /= factors.Sum();
            }
            return avgResult;
        }
        #endregion Methods 
    }
}
