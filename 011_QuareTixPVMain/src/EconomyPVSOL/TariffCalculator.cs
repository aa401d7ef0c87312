/*
 * Turns a PV simulation's monthly energy figures and the configured production tariffs into
 * monthly tariff income and electricity-cost savings, and writes them back into the shared model.
 * The constructor copies energies, ratios, the commissioning date and monthly price-change rates
 * from the model, then sizes the calculation window and builds each tariff's month-by-month
 * PayoutValidity list before creating the Incentives, Savings, Degradation and PriceIncrease
 * helpers that depend on that window. Calculate then fills the incentive components per elapsed
 * month and tariff, computes savings, and copies the results into ModelClass.Instance. Elapsed
 * months index results, validity, degradation and price increase, while calendar months (0–11)
 * index the simulated monthly energies.
 */
using QuareTix.PV.Main.Model.Economy.EconomyPVSOL;
using QuareTix.PV.Main.PvField;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.EconomyPVSOL
{
    /// <summary>
    /// Intended to be constructed and then calculated once: the monthly component arrays are
    /// accumulated with += and the result lists are appended to, so a second Calculate on the same
    /// instance adds onto the first run's values.
    /// </summary>
    public class TariffCalculator
    {
        public Incentives Incentives { get; set; }

        public Savings Savings { get; set; }

        public PriceIncrease PriceIncrease { get; set; }

        public Degradation Degradation { get; set; }

        public ProductionTariffList ProductionTariffList { get; set; }

        public DemandTariffModel DemandTariff { get; set; }

        public ModuleArea ModuleField { get; set; }

        /// <summary>
        /// Commissioning date; tariff start dates are compared with it to shift each tariff's
        /// payout months.
        /// </summary>
        public DateTime InbetriebnahmeDatum { get; set; }

        public double PowerFeedInYearly { get; set; }

        /// <summary>
        /// Simulated grid feed-in per calendar month in SI energy (joules); it is divided by
        /// 3,600,000 wherever it is priced as kWh.
        /// </summary>
        public double[] PowerFeedInMonthly { get; set; }

        public double PowerFeedInMonthlyRatio { get; set; }

        /// <summary>
        /// Converted from joules to kWh in the constructor, unlike the monthly arrays, which stay
        /// in SI units.
        /// </summary>
        public double PowerGeneratedYearly { get; set; }

        public double[] PowerGeneratedMonthly { get; set; }

        /// <summary>
        /// Derived in the constructor as generation minus the value read for feed-in, not read from
        /// the simulation.
        /// </summary>
        public double PowerConsumptionYearly { get; set; }

        /// <summary>
        /// Grid import per calendar month in joules, used by CalculateSavings to back out the
        /// self-consumed energy.
        /// </summary>
        public double[] NetzbezugMonthly { get; set; }

        public double[] PowerConsumptionMonthly { get; set; }

        /// <summary>
        /// The yearly value is converted to kWh per kWp, while the monthly array keeps the raw SI
        /// values.
        /// </summary>
        public double EnergyYieldYearlyInKWhproKWp { get; set; }

        public double[] EnergyYieldMonthlyInKWhproKWp { get; set; }

        public bool HasConsumption { get; set; } = false;

        /// <summary>
        /// Both this and ConsumptionToProductionRatio are read from the same yearly
        /// self-consumption share of the simulation.
        /// </summary>
        public double OwnConsumptionRatio { get; set; }

        public double InstalledCapacity { get; set; }

        public double ConsumptionToProductionRatio { get; set; }

        /// <summary>
        /// Zero-based calendar month of commissioning (0 = January); adding an elapsed month and
        /// taking % 12 gives the calendar month whose simulated energy is used.
        /// </summary>
        public int StartingMonth { get; set; } = 0;

        /// <summary>
        /// Set only when at least one production tariff exists; the extended values are derived
        /// from CalculationTimeFrameInMonths plus one year.
        /// </summary>
        public int CalculationTimeFrameFullInYears { get; set; } = 0;

        public int CalculationTimeFrameInMonths { get; set; } = 0;

        public int ExtendedCalculationTimeFrameFullInYears { get; set; } = 0;

        public int ExtendedCalculationTimeFrameInMonths { get; set; } = 0;

        public int IncentivesPayoutInMonths { get; set; } = 0;

        /// <summary>
        /// Holds months, not years: the running maximum over all tariffs of the evaluation period
        /// in years times 12, plus the rest of the first year for full-year payouts.
        /// </summary>
        public double Betrachtungszeitraum { get; set; } = 0;

        public double SolarElectricityMarketPrice { get; set; }

        /// <summary>
        /// Yearly change factors divided by 12 and applied as (1 + f)^month; e.g. 0.012 a year
        /// gives 0.001 a month and 1.001^12 ≈ 1.0121 after twelve months.
        /// </summary>
        public double PreisaenderungsFaktorEigenverbrauchsverguetung { get; set; }

        public double PreisaenderungsFaktorEinspeiseverguetung { get; set; }

        public double PreisaenderungsFaktorGrundverguetung { get; set; }

        /// <summary>
        /// Reset to false at the end of the constructor, so debug output only appears if it is set
        /// after construction and before Calculate.
        /// </summary>
        public bool IsDebugging { get; set; }

        /// <summary>
        /// Reads all inputs from data, with some values taken from ModelClass.Instance instead; the
        /// commissioning date must have a value, because .Value on an empty nullable throws.
        /// </summary>
        public TariffCalculator(ModelClass data)
        {
            this.ProductionTariffList = data.ProductionTariffList;
            this.DemandTariff = data.DemandTariffModel;
            this.PowerFeedInMonthly = data.Result.SimulationResults.ResultsVerbrauch.Netzeinspeisung.MonthlyValuesSI;
            this.PowerFeedInMonthlyRatio = 0;
            this.PowerFeedInYearly = data.Result.SimulationResults.ResultsVerbrauch.Netzeinspeisung.ValueInCurrentUnitSystemAsDouble(0);
            // Dividing by 3,600,000 converts joules to kWh (1 kWh = 3.6 MJ).
            this.PowerGeneratedYearly = data.Result.SimulationResults.PVGeneratorenergieAC.YearlyValueSI / 3600000;
            this.PowerGeneratedMonthly = data.Result.SimulationResults.PVGeneratorenergieAC.MonthlyValuesSI;
            NetzbezugMonthly = data.Result.SimulationResults.ResultsVerbrauch.Netzbezug.MonthlyValuesSI;
            this.EnergyYieldYearlyInKWhproKWp = ModelClass.Instance.Result.SimulationResults.SpezJahresErtrag.YearlyValueSI / 3600000;
            this.EnergyYieldMonthlyInKWhproKWp = ModelClass.Instance.Result.SimulationResults.SpezJahresErtrag.MonthlyValuesSI;
            this.InstalledCapacity = data.PVModule.GesamtGeneratorleistung;
            this.HasConsumption = data.SystemData.HasConsumption;
            this.PowerConsumptionMonthly = data.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauch.MonthlyValuesSI;
            this.OwnConsumptionRatio = data.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.YearlyValueSI;
            this.PowerConsumptionYearly = PowerGeneratedYearly - PowerFeedInYearly;
            this.ConsumptionToProductionRatio = ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.YearlyValueSI;
            this.SolarElectricityMarketPrice = data.EconomyModel.SolarElectricityMarketPrice;
            // Month - 1 makes the month zero-based, so it can be combined with % 12 to index the
            // 12-entry monthly arrays.
            this.StartingMonth = data.ProjectData.InbetriebnahmeDatum.Value.Month - 1;
            this.InbetriebnahmeDatum = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value;
            // Yearly percentages are turned into monthly rates here so they can be compounded per
            // elapsed month in the incentive formulas.
            this.PreisaenderungsFaktorEigenverbrauchsverguetung = data.EconomyModel.PreisaenderungsFaktorEigenverbrauchsverguetung / 12;
            this.PreisaenderungsFaktorEinspeiseverguetung = data.EconomyModel.PreisaenderungsFaktorEinspeiseverguetung / 12;
            this.PreisaenderungsFaktorGrundverguetung = data.EconomyModel.PreisaenderungsFaktorGrundverguetung / 12;

            // Order matters: SetValidityMonthsPerModule pads each validity list up to
            // ExtendedCalculationTimeFrameInMonths, which CalculationAndPayoutTimeFrame must
            // already have set, and both rely on StartingMonth and InbetriebnahmeDatum assigned
            // above.
            CalculationAndPayoutTimeFrame();
            SetValidityMonthsPerModule();
            this.IsDebugging = false;

            // The helpers are built only after the time frame is known; PriceIncrease receives the
            // start month and extended month count explicitly.
            this.Incentives = new Incentives(this);
            this.Savings = new Savings(this);
            this.Degradation = new Degradation(this);
            this.PriceIncrease = new PriceIncrease(this.StartingMonth, this.ExtendedCalculationTimeFrameInMonths, data.EconomyModel.StrompreisaenderungsFaktor);
        }

        /// <summary>
        /// Incentives must be computed before savings and before the results are copied into the
        /// model, because SaveResultsInModelClass reads the lists and first-year figures these
        /// steps fill.
        /// </summary>
        public void Calculate()
        {
            CalculateIncentives();
            CalculateSavings();
            SaveResultsInModelClass();

            if (this.IsDebugging == true)
            {
                DebugOutput();
                this.Incentives.Debug();
                this.Savings.Debug();
                this.Degradation.Debug();
            }
        }

        /// <summary>
        /// For each elapsed month i and each tariff j, one of three per-tariff calculations adds
        /// into the shared component arrays, and the sum of the four components becomes the month's
        /// incentive total. Without tariffs, only direct sale at the market price is counted.
        /// </summary>
        private void CalculateIncentives()
        {
            int i, j, k;
            if (ProductionTariffList.ProductionTariffModels != null && ProductionTariffList.ProductionTariffModels.Count > 0)
            {
                for (i = 0; i < ExtendedCalculationTimeFrameInMonths; i++)
                {
                    bool flag = false;
                    for (j = 0; j < ProductionTariffList.ProductionTariffModels.Count; j++)
                    {
                        // Calendar month of elapsed month i: with StartingMonth 3 (April) and i =
                        // 10, k = 13 % 12 = 1 (February).
                        k = (this.StartingMonth + i) % 12;

                        // False only when the tariff has consumption ranges but neither feed-in
                        // ranges nor generation ranges; a tariff like that never takes the
                        // no-payout branch.
                        bool hasPayout = !(ProductionTariffList.ProductionTariffModels[j].FeedInTariff.RangeValues.Count == 0 &&
                                           ProductionTariffList.ProductionTariffModels[j].ConsumptionTariff.RangeValues.Count != 0) ||
                                            ProductionTariffList.ProductionTariffModels[j].GenerationTariff.RangeValues.Count != 0;

                        // The no-payout branch is used when this tariff is not valid in month i
                        // (flag 0 or past the list end), it has a payout kind, and no earlier
                        // tariff with feed-in ranges was paid in this month; otherwise the tariff
                        // is priced with or without self-consumption.
                        if (((i < ProductionTariffList.ProductionTariffModels[j].PayoutValidity.Count &&
                            ProductionTariffList.ProductionTariffModels[j].PayoutValidity[i] == 0) ||
                            i > ProductionTariffList.ProductionTariffModels[j].PayoutValidity.Count - 1) &&
                            hasPayout == true &&
                            flag == false)
                        {
                            NoPayoutCalculation(j, i, k);
                        }
                        else
                        {
                            if (this.HasConsumption == true)
                            {
                                HasConsumptionCalculation(j, i, k);
                            }
                            else
                            {
                                NoConsumptionCalculation(j, i, k);
                            }

                            // After a tariff with feed-in ranges has been priced in this month,
                            // later tariffs in the same month skip the no-payout branch and are
                            // priced instead.
                            if (ProductionTariffList.ProductionTariffModels[j].FeedInTariff.RangeValues.Count > 0)
                            {
                                flag = true;
                            }
                        }
                    }

                    // DirectSaleOfPower is assigned rather than added by each per-tariff
                    // calculation, so only the last tariff processed in the month contributes to
                    // this total, while the other three components accumulate over all tariffs.
                    this.Incentives.MonthlyResults.Add
                    (
                        this.Incentives.Components.FeedIn.Monthly[i]
                        + this.Incentives.Components.Consumption.Monthly[i]
                        + this.Incentives.Components.Generation.Monthly[i]
                        + this.Incentives.Components.DirectSaleOfPower.Monthly[i]
                    );
                }
            }
            else
            {
                // NoPayoutCalculation ignores its tariff argument, so passing 0 is safe even with
                // no tariff list entries.
                for (i = 0; i < ExtendedCalculationTimeFrameInMonths; i++)
                {                    
                    k = (this.StartingMonth + i) % 12;
                    NoPayoutCalculation(0, i, k);
                    this.Incentives.MonthlyResults.Add(this.Incentives.Components.DirectSaleOfPower.Monthly[i]);
                }
            }

            // Only the combined first-month total is prorated; the component arrays and breakdowns
            // keep the full first month.
            if (this.Incentives.MonthlyResults.Count > 0)
            {
                this.Incentives.MonthlyResults[0] = this.Incentives.MonthlyResults[0] * GetFirstMonthPorportion();
            }            
        }

        /// <summary>
        /// Share of the commissioning month from the commissioning day onward: commissioning on the
        /// 16th of a 30-day month gives 1 - 15/30 = 0.5; on the 1st it gives 1.
        /// </summary>
        public float GetFirstMonthPorportion()
        {
            int dayOfMonth = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Day;
            int month = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Month;
            int year = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Year;

            float daysInMonth = DateTime.DaysInMonth(year, month);
            float result = 1 - ((dayOfMonth-1) / daysInMonth);
            return result;
        }

        /// <summary>
        /// Complement of GetFirstMonthPorportion, the share of the commissioning month before the
        /// commissioning day: 16th of a 30-day month gives 15/30 = 0.5; both shares always add up
        /// to 1.
        /// </summary>
        public float GetTwelvethMonthPorportion()
        {
            int dayOfMonth = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Day;
            int month = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Month;
            int year = ModelClass.Instance.ProjectData.InbetriebnahmeDatum.Value.Year;

            float daysInMonth = DateTime.DaysInMonth(year, month);
            float result = ((dayOfMonth-1) / daysInMonth);
            return result;
        }

        /// <summary>
        /// Prices one tariff for one elapsed month when there is no consumption model. Each
        /// incentive is validity flag × rate × compounded monthly price change × payout ratio ×
        /// degradation × calendar-month energy converted to kWh; e.g. rate 0.08, 360,000,000 J (100
        /// kWh), month 0, ratio 1, degradation 1 gives 8.
        /// </summary>
        private void NoConsumptionCalculation(int tariff, int month, int amountMonth)
        {
            
            var genMaximalPayoutRatio = this.Incentives.GenerationMaximalPayoutRatioList[tariff];
            var feedInMaximalPayoutRatio = this.Incentives.FeedInMaximalPayoutRatioList[tariff];
            // The share of feed-in above the tariff's maximal payout ratio, which is priced at the
            // solar market price as direct sale at the end of this method.
            var selfConsumption = 1 - Incentives.FeedInMaximalPayoutRatioList[tariff];

            // Stored per elapsed month; SaveResultsInModelClass later reads only the first 12
            // entries.
            this.Degradation.NetzeinspeisungImErstenJahr[month] = this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth];

            //Einspeise Vergütung
            this.Incentives.MonthlyBreakdown[tariff].FeedIn.Monthly[month] =
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.FeedInCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEinspeiseverguetung), month) *
                feedInMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1 / 3600000.0));

           // The breakdown for this tariff gets the feed-in amount assigned, while the combined
           // component adds it on top of the amounts from other tariffs in the same month.
           this.Incentives.Components.FeedIn.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.FeedInCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEinspeiseverguetung), month) *
                feedInMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1 / 3600000.0));

            //Eigenverbrauchs Vergütung
            this.Incentives.MonthlyBreakdown[tariff].Consumption.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.ConsumptionCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEigenverbrauchsverguetung), month) * 
                this.Degradation.Monthly[month] * PowerConsumptionMonthly[amountMonth] * (1 / 3600000.0));

            // No maximal ratio applies to consumption here; the self-consumed monthly energy is
            // paid at the consumption rate.
            this.Incentives.Components.Consumption.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.ConsumptionCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEigenverbrauchsverguetung), month) *
                this.Degradation.Monthly[month] * PowerConsumptionMonthly[amountMonth] * (1 / 3600000.0));

            //Erzeugungsvergütung
            this.Incentives.MonthlyBreakdown[tariff].Generation.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.GenerationCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorGrundverguetung), month) * 
                genMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerGeneratedMonthly[amountMonth] * (1 / 3600000.0));

            // Generation is priced on the total monthly PV output, limited by the tariff's
            // generation payout ratio.
            this.Incentives.Components.Generation.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.GenerationCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorGrundverguetung), month) * 
                genMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerGeneratedMonthly[amountMonth] * (1 / 3600000.0));

           //Erlös aus Direktvermarktung
            this.Incentives.Components.DirectSaleOfPower.Monthly[month] =
                SolarElectricityMarketPrice *
                selfConsumption *
                (this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1 / 3600000.0));
        }

        /// <summary>
        /// Prices one tariff for one elapsed month when a consumption model exists. It differs from
        /// NoConsumptionCalculation in how the payable feed-in share is chosen, in applying a range
        /// ratio and sign to the consumption payment, and in assigning every per-tariff breakdown
        /// value instead of adding to it.
        /// </summary>
        private void HasConsumptionCalculation(int tariff, int month, int amountMonth)
        {
            
            var genMaximalPayoutRatio = this.Incentives.GenerationMaximalPayoutRatioList[tariff];
            var feedInMaximalPayoutRatio = 0.0;
            var rangeRatio = 1.0;
            var selfConsumption = 0.0;
            // An expense-type consumption tariff gives a negative consumption amount, which lowers
            // the month total.
            double isNegativeVariable = ProductionTariffList.ProductionTariffModels[tariff].ConsumptionTariff.IsExpense == true ? -1 : 1;

            // If the yearly self-consumption share exceeds 1 minus the maximal feed-in ratio, all
            // feed-in is payable and nothing goes to direct sale for every month.
            if (ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.YearlyValueSI > (1-Incentives.FeedInMaximalPayoutRatioList[tariff]))
            {
                feedInMaximalPayoutRatio = 1;
                selfConsumption = 0;
            }
            else
            {
                var monthlyShare = ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.MonthlyValuesSI[amountMonth];
                // Otherwise the monthly share decides: with maximal ratio 0.7 and monthly share
                // 0.1, 0.7 / 0.9 ≈ 0.778 of the feed-in is paid at the tariff and 0.222 is sold
                // directly; a monthly share of 0.3 or more pays the full feed-in.
                feedInMaximalPayoutRatio = monthlyShare >= (1 - this.Incentives.FeedInMaximalPayoutRatioList[tariff]) ? 1 : this.Incentives.FeedInMaximalPayoutRatioList[tariff] * (1 / (1 - monthlyShare));
                selfConsumption = 1 - feedInMaximalPayoutRatio;
            }

            this.Degradation.NetzeinspeisungImErstenJahr[month] = this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth];
            // Per-tariff factor from the consumption ranges that scales the consumption payment.
            rangeRatio = this.Incentives.ConsumptionRangeRatioList[tariff];
            
            //Einspeise Vergütung            
            this.Incentives.Components.FeedIn.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.FeedInCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEinspeiseverguetung), month) * 
                feedInMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1 / 3600000.0));

            // Unlike the combined components, which accumulate across tariffs, each breakdown
            // entry here holds only this tariff's amount for the month.
            this.Incentives.MonthlyBreakdown[tariff].FeedIn.Monthly[month] =
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.FeedInCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEinspeiseverguetung), month) *
                feedInMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1 / 3600000.0));
            
            //Eigenverbrauchs Vergütung            
            this.Incentives.Components.Consumption.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.ConsumptionCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEigenverbrauchsverguetung), month) *
                rangeRatio * isNegativeVariable *
                this.Degradation.Monthly[month] * PowerConsumptionMonthly[amountMonth] * (1 / 3600000.0));
            
            // The same expression as the combined consumption component, so breakdown and combined
            // values match for a single tariff.
            this.Incentives.MonthlyBreakdown[tariff].Consumption.Monthly[month] =                                
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.ConsumptionCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorEigenverbrauchsverguetung), month) *
                rangeRatio * isNegativeVariable *
                this.Degradation.Monthly[month] * PowerConsumptionMonthly[amountMonth] * (1 / 3600000.0));
            
            //Erzeugungsvergütung            
            this.Incentives.Components.Generation.Monthly[month] +=
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.GenerationCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorGrundverguetung), month) *
                genMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerGeneratedMonthly[amountMonth] * (1 / 3600000.0));

            // Generation uses the full monthly output, independent of the feed-in split computed
            // above.
            this.Incentives.MonthlyBreakdown[tariff].Generation.Monthly[month] = 
                ProductionTariffList.ProductionTariffModels[tariff].PayoutValidity[month] *
                (this.Incentives.GenerationCalculationRateList[tariff] *
                Math.Pow((1 + this.PreisaenderungsFaktorGrundverguetung), month) *
                genMaximalPayoutRatio *
                this.Degradation.Monthly[month] * PowerGeneratedMonthly[amountMonth] * (1 / 3600000.0));
            
            //Erlös aus Direktvermarktung
            this.Incentives.Components.DirectSaleOfPower.Monthly[month] =
                SolarElectricityMarketPrice *
                selfConsumption *
                (this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1/ 3600000.0));
        }

        /// <summary>
        /// Used when a tariff pays nothing in this month and when no tariffs exist: tariff
        /// incentives stay unchanged and the whole degraded feed-in is valued at the solar market
        /// price.
        /// </summary>
        private void NoPayoutCalculation(int tariff, int month, int amountMonth)
        {
            // Still records degraded feed-in, so the first-year degraded feed-in saved to the
            // model is complete even in unpaid months.
            this.Degradation.NetzeinspeisungImErstenJahr[month] = this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth];

            //Einspeise Vergütung            
            this.Incentives.Components.FeedIn.Monthly[month] += 0;

            //Eigenverbrauchs Vergütung            
            this.Incentives.Components.Consumption.Monthly[month] += 0;

            //Erzeugungsvergütung            
            this.Incentives.Components.Generation.Monthly[month] += 0;

            //Erlös aus Direktvermarktung
            this.Incentives.Components.DirectSaleOfPower.Monthly[month] =
                SolarElectricityMarketPrice *
                (this.Degradation.Monthly[month] * PowerFeedInMonthly[amountMonth] * (1 / 3600000.0));
        }

        /// <summary>
        /// Only runs with a consumption model; otherwise the savings lists stay empty. For each
        /// elapsed month it values the self-consumed energy at the escalated energy rate, reduced
        /// by degradation, and records the cost of the full demand without PV.
        /// </summary>
        private void CalculateSavings()
        {
            if (HasConsumption == true)
            {
                // Monthly demand already in kWh, indexed by calendar month, unlike the joule-based
                // simulation arrays.
                List<double> listMonthlyTotalConsumption = ModelClass.Instance.VerbrauchData.Verbrauch.MonateInkWh;

                for (int i = 0; i < ExtendedCalculationTimeFrameInMonths; i++)
                {
                    int m = (this.StartingMonth + i) % 12;
                    // Self-consumed energy is demand minus grid import converted to kWh, clamped
                    // at zero: 300 kWh demand and 720,000,000 J (200 kWh) import give 100 kWh.
                    double amountSeflConsumption = listMonthlyTotalConsumption[m] - NetzbezugMonthly[m] * (1 / 3600000.0) < 0 ? 0 : listMonthlyTotalConsumption[m] - NetzbezugMonthly[m] * (1 / 3600000.0);
                    // PriceIncrease is indexed by elapsed month, so the energy price escalates
                    // from commissioning while the energies repeat by calendar month.
                    double variableSavingsPerMonth = this.Savings.EnergyRate * this.PriceIncrease.Monthly[i];
                    double savingsPerMonth = variableSavingsPerMonth * this.Degradation.Monthly[i] * amountSeflConsumption;

                    // The cost before PV uses the whole monthly demand and no degradation factor.
                    this.Savings.ElectricityCostsBefore.Add(variableSavingsPerMonth * listMonthlyTotalConsumption[m]);
                    this.Savings.MonthlyResults.Add(savingsPerMonth);
                }
            }
        }

        /// <summary>
        /// Sizes the calculation window in months. With tariffs, each one's span is the evaluation
        /// period (plus the rest of the first year for full-year payouts) or its payout duration
        /// shifted by a later start, whichever is longer, and the largest span over all tariffs
        /// wins; the extended window adds one more year.
        /// </summary>
        private void CalculationAndPayoutTimeFrame()
        {
            if (ProductionTariffList.ProductionTariffModels != null && ProductionTariffList.ProductionTariffModels.Count > 0)
            {
                double helper = 0;
                int support = 0;

                foreach (var tariff in ProductionTariffList.ProductionTariffModels)
                {
                    helper = 0;
                    support = 0;

                    if (tariff.FullYearPayout == true)
                    {
                        // Full-year payout extends to the end of the last calendar year: 20 years
                        // starting in April (StartingMonth 3) gives 240 + 9 = 249 months.
                        helper = ((ModelClass.Instance.EconomyModel.Betrachtungszeitraum * 12) + (12 - StartingMonth));
                    }
                    else
                    {
                        helper = (ModelClass.Instance.EconomyModel.Betrachtungszeitraum * 12);
                    }

                    this.Betrachtungszeitraum = helper > this.Betrachtungszeitraum ? helper : this.Betrachtungszeitraum;

                    // A tariff starting after commissioning needs its duration plus the month gap;
                    // e.g. 240 months starting two months later gives 242.
                    int paidSpan = tariff.FullPayoutDurationInMonths + (tariff.InUseFrom.CompareTo(this.InbetriebnahmeDatum) > 0 ? (tariff.InUseFrom.Year - this.InbetriebnahmeDatum.Year) * 12 + tariff.InUseFrom.Month - this.InbetriebnahmeDatum.Month : 0);
                    // Continuing the example, with Betrachtungszeitraum 249 and paidSpan 240 this
                    // gives 249 months.
                    support = this.Betrachtungszeitraum < paidSpan ? paidSpan : (int)this.Betrachtungszeitraum;
                    this.CalculationTimeFrameInMonths = support > this.CalculationTimeFrameInMonths ? support : this.CalculationTimeFrameInMonths;
                    this.ExtendedCalculationTimeFrameInMonths = this.CalculationTimeFrameInMonths + 12;
                    // Integer division plus one: 249 months gives 20 + 1 = 21 full years, the
                    // extended window 261 months and 22 years.
                    this.CalculationTimeFrameFullInYears = (this.CalculationTimeFrameInMonths / 12) + 1;
                    this.ExtendedCalculationTimeFrameFullInYears = this.CalculationTimeFrameFullInYears + 1;
                }
            }
            else
            {
                // Without tariffs, only the extended values are set and
                // CalculationTimeFrameInMonths stays 0: 20 years gives 21 years and 252 months.
                this.ExtendedCalculationTimeFrameFullInYears = (int)(ModelClass.Instance.EconomyModel.Betrachtungszeitraum + 1);
                this.ExtendedCalculationTimeFrameInMonths = ExtendedCalculationTimeFrameFullInYears * 12;
            }            
        }

        /// <summary>
        /// Rebuilds each tariff's PayoutValidity as one 0/1 flag per elapsed month since
        /// commissioning, shifting the paid months by the gap between the tariff start and the
        /// commissioning date. The tariff models in the list are modified in place.
        /// </summary>
        private void SetValidityMonthsPerModule()
        {
            int parameter1 = 0;
            int parameter2 = 0;
            DateTime inbetriebnahmeDatum;
            int months;
                        
            foreach (var module in ProductionTariffList.ProductionTariffModels)
            {
                parameter1 = 0;
                parameter2 = 0;
                inbetriebnahmeDatum = module.InUseFrom;
                months = module.FullPayoutDurationInMonths;

                // Cleared first, so rebuilding the lists does not append to earlier flags.
                module.PayoutValidity.Clear();

                // CompareTo compares full date and time, but the gap is counted in whole calendar
                // months, so a start in the same month gives a gap of 0 even if the day differs.
                if (inbetriebnahmeDatum.CompareTo(this.InbetriebnahmeDatum) > 0)
                {
                    parameter1 = (inbetriebnahmeDatum.Year - this.InbetriebnahmeDatum.Year) * 12 + inbetriebnahmeDatum.Month - this.InbetriebnahmeDatum.Month;
                }
                else if (inbetriebnahmeDatum.CompareTo(this.InbetriebnahmeDatum) < 0)
                {
                    parameter2 = (this.InbetriebnahmeDatum.Year - inbetriebnahmeDatum.Year) * 12 + this.InbetriebnahmeDatum.Month - inbetriebnahmeDatum.Month;
                }

                for (int i = 0; i < parameter1; i++)
                {
                    module.PayoutValidity.Add(0);
                }

                // After the leading zeros come the paid months; a tariff starting two months later
                // with 12 months of payout gives two 0s followed by twelve 1s.
                for (int i = parameter1; i < months + parameter1; i++)
                {
                    module.PayoutValidity.Add(1);
                }
                
                // A tariff that started before commissioning has already used part of its
                // duration: started 2 months earlier with 240 months, flags 238 and 239 are set
                // back to 0, leaving 238 paid months; if the gap is at least the duration, every
                // flag becomes 0.
                int tmpPayout = (months - parameter2 > 0) ? months - parameter2 : 0;
                int tmpPaidYears = tmpPayout;
                for (int i = tmpPayout; i < months; i++)
                {
                    module.PayoutValidity[i] = 0;
                    tmpPaidYears = i + 1;
                }

                // Pads with zeros; because the padding starts from an index no larger than the
                // duration, each list ends with at least ExtendedCalculationTimeFrameInMonths
                // entries, which the incentive loop indexes by elapsed month.
                for (int i = tmpPaidYears; i < this.ExtendedCalculationTimeFrameInMonths; i++)
                {
                    module.PayoutValidity.Add(0);
                }
            }          
        }

        /// <summary>
        /// Publishes the monthly lists, first-year totals, specific rates, per-tariff breakdowns
        /// and the degraded first-year feed-in to ModelClass.Instance, replacing its previous
        /// values.
        /// </summary>
        private void SaveResultsInModelClass()
        {
            // The model's existing lists are emptied before the properties are pointed at this
            // calculator's result lists.
            ModelClass.Instance.EconomyModel.MonatlicheVerguetung.Clear();
            ModelClass.Instance.EconomyModel.MonatlicheEinsparungen.Clear();

            ModelClass.Instance.EconomyModel.MonatlicheVerguetung = this.Incentives.MonthlyResults;
            ModelClass.Instance.EconomyModel.MonatlicheEinsparungen = this.Savings.MonthlyResults;
            ModelClass.Instance.EconomyModel.JaehrlicheStromKostenVorher = this.Savings.ElectricityCostsBeforePerYear;
            ModelClass.Instance.EconomyModel.JaehrlicheEinsparungen = this.Savings.SavingsPerYear;            
            // Only the first entry of the yearly incentive list is set here.
            ModelClass.Instance.EconomyModel.JaehrlicheVerguetung[0] = this.Incentives.FirstYear;

            ModelClass.Instance.EconomyModel.JaehrlicheEinspeiseverguetung = this.Incentives.Components.FeedIn.FirstYear;
            ModelClass.Instance.EconomyModel.JaehrlicheEigenverbrauchsverguetung = this.Incentives.Components.Consumption.FirstYear;
            ModelClass.Instance.EconomyModel.JaehrlicheErzeugungsverguetung = this.Incentives.Components.Generation.FirstYear;
            ModelClass.Instance.EconomyModel.JaehrlicheVerguetungAusDirektvermarktung = this.Incentives.Components.DirectSaleOfPower.FirstYear;

            ModelClass.Instance.EconomyModel.SpezifischeEinspeiseverguetung = this.Incentives.FeedInCalculationRateList;
            ModelClass.Instance.EconomyModel.SpezifischeEigenverbrauchsverguetung = this.Incentives.ConsumptionCalculationRateList;
            ModelClass.Instance.EconomyModel.SpezifischeErzeugungssverguetung = this.Incentives.GenerationCalculationRateList;       
            
            // Iterates the model's tariff list, so the incentive breakdown needs one entry for
            // each of those tariffs.
            for (int i = 0; i < ModelClass.Instance.ProductionTariffList.ProductionTariffModels.Count; i++)
            {
                ModelClass.Instance.ProductionTariffList.ProductionTariffModels[i].Results = new IncentiveConcepts(this.ExtendedCalculationTimeFrameInMonths);
                // Each tariff's Results ends up holding its breakdown from the incentive
                // calculation.
                ModelClass.Instance.ProductionTariffList.ProductionTariffModels[i].Results = this.Incentives.MonthlyBreakdown[i];
            }
            
            ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.NetzeinspeisungDegradiert.YearlyValueSI = 0;
            // The 12 entries are elapsed months, so index 0 is the commissioning month rather than
            // January; the yearly value is their sum in SI units.
            for (int i = 0; i < 12; i++)
            {
                ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.NetzeinspeisungDegradiert.MonthlyValuesSI[i] = Degradation.NetzeinspeisungImErstenJahr[i];
                ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.NetzeinspeisungDegradiert.YearlyValueSI += Degradation.NetzeinspeisungImErstenJahr[i];
            }
        }

        /// <summary>
        /// Console dump of inputs, time frames, monthly self-consumption shares and each tariff's
        /// validity flags, called from Calculate only when IsDebugging is set.
        /// </summary>
        private void DebugOutput()
        {
            System.Console.WriteLine("########## READ DATA ##########");
            System.Console.WriteLine("Betrachtungszeitraum " + this.IncentivesPayoutInMonths);
            System.Console.WriteLine("DURCHFÜHRUNG - Berechnungszeitraum Die Erstvergütung - und Stromkosten Berechnung wird zu Testzwecken erhöht. (Monate) " + this.CalculationTimeFrameInMonths);
            System.Console.WriteLine("DURCHFÜHRUNG - Berechnungszeitraum Die Erstvergütung wird zu Testzwecken erhöht. (Jahre) " + this.CalculationTimeFrameFullInYears);
            System.Console.WriteLine("DURCHFÜHRUNG - Berechnungszeitraum Stromkosten und Stromeinsparungen werden zu Testzwecken erhöht. (Monate) " + this.ExtendedCalculationTimeFrameInMonths);
            System.Console.WriteLine("DURCHFÜHRUNG - Berechnungszeitraum Stromkosten und Stromeinsparungen  werden zu Testzwecken erhöht. (Jahre) " + this.ExtendedCalculationTimeFrameFullInYears);
            System.Console.WriteLine("Eigenverbrauchsrate " + this.OwnConsumptionRatio);

            System.Console.WriteLine("Erzeugung: " + this.PowerGeneratedYearly);
            System.Console.WriteLine("Einspeisung: " + this.PowerFeedInYearly);
            System.Console.WriteLine("Verbrauch: " + this.PowerConsumptionYearly);
            System.Console.WriteLine("Eigenverbrauchsanteil: " + this.ConsumptionToProductionRatio + " SOLten es 27,57 sein.");

            for (int i = 0; i < ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.MonthlyValuesSI.Length; i++)
            {
                System.Console.WriteLine("Eigenverbrauchsanteil, " + i + ": " + ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.MonthlyValuesSI[i]);
            }
            for (int i = 0; i < ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.MonthlyValuesSI.Length; i++)
            {
                // Self-consumed energy per calendar month is printed as the monthly share times
                // the month's PV output in kWh.
                System.Console.WriteLine("Verbrauch in kWh, " + i + ": " + ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Eigenverbrauchsanteil.MonthlyValuesSI[i] * (ModelClass.Instance.Result.SimulationResults.PVGeneratorenergieAC.MonthlyValuesSI[i] / 3600000));
            }

            System.Console.WriteLine("Erzeugung in kWh/a " + ModelClass.Instance.Result.SimulationResults.PVGeneratorenergieAC.YearlyValueSI / 3600000);
            System.Console.WriteLine("Einspeisung in kWh/a " + ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Netzeinspeisung.YearlyValueSI / 3600000);
            System.Console.WriteLine("Verbrauch in kWh/a " + ((ModelClass.Instance.Result.SimulationResults.PVGeneratorenergieAC.YearlyValueSI - ModelClass.Instance.Result.SimulationResults.ResultsVerbrauch.Netzeinspeisung.YearlyValueSI) / 3600000));

            foreach (var tariff in this.ProductionTariffList.ProductionTariffModels)
            {
                for (int i = 0; i < tariff.PayoutValidity.Count; i++)
                {
                    System.Console.WriteLine("Vergütungsart (" + tariff.Name + "): PayoutValidityMonth, " + i + ": " + tariff.PayoutValidity[i]);
                }
            }

            System.Console.WriteLine("########## END READ DATA ##########");
        }
    }
}
