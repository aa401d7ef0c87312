/*
 * Derives tariff incentive rates for a PV calculation from the production tariff models held by a
 * TariffCalculator. The constructor walks each ProductionTariffModel once and fills parallel lists
 * with a feed-in, consumption and generation rate, a maximal payout ratio for each, and a
 * consumption range ratio. Each of these values is found by comparing the calculator's
 * InstalledCapacity with a tariff's RangeValues, read through OrderRangeValues in ascending Key
 * order. The summed rate properties add the per-model values, FirstYear totals MonthlyResults once
 * that list holds more than twelve entries, and Debug prints the stored state to the console.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.EconomyPVSOL
{
    /// <summary>
    ///  this class provide import data and help calculation for TariffCalculator
    /// </summary>
    public class Incentives
    {
        /// <summary>
        ///  the TariffCalculator class instance
        /// </summary>
        public TariffCalculator Calculator { get; set; }
        /// <summary>
        ///  the IncentiveConcept class instance
        /// </summary>
        public IncentiveConcepts Components { get; set; }
        /// <summary>
        ///  the IncentiveConcept class instances
        /// </summary>
        public IncentiveConcepts[] MonthlyBreakdown { get; set; }
        /// <summary>
        /// a feed in calculation rate value
        /// </summary>
        public double FeedInCalculationRate
        {
            get
            {
                // Adds every per-model feed-in rate, so two tariff models with rates 0.10 and 0.05
                // give 0.15; an empty list gives 0.
                double sum = 0;
                FeedInCalculationRateList.ForEach(x => sum += x);
                return sum;
            }
        }
        /// <summary>
        /// a consumption calculation rate value
        /// </summary>
        public double ConsumptionCalculationRate
        {
            get
            {
                double sum = 0;
                ConsumptionCalculationRateList.ForEach(x => sum += x);
                return sum;
            }
        }
        /// <summary>
        /// a generation calculation rate value
        /// </summary>
        public double GenerationCalculationRate
        {
            get
            {
                double sum = 0;
                GenerationCalculationRateList.ForEach(x => sum += x);
                return sum;
            }
        }
        /// <summary>
        /// These three scalar ratios are not assigned by the constructor, which fills only the
        /// per-model lists below, so they stay 0 until set.
        /// </summary>
        public double FeedInMaximalPayoutRatio { get; set; }
        public double ConsumptionMaximalPayoutRatio { get; set; }
        public double GenerationMaximalPayoutRatio { get; set; }
        /// <summary>
        /// The constructor adds one entry to each of these lists per ProductionTariffModel, in list
        /// order, so index i in every list and in MonthlyBreakdown refers to the same tariff model.
        /// </summary>
        public List<double> FeedInCalculationRateList { get; set; }
        public List<double> ConsumptionCalculationRateList { get; set; }
        public List<double> GenerationCalculationRateList { get; set; }
        public List<double> FeedInMaximalPayoutRatioList { get; set; }
        public List<double> ConsumptionMaximalPayoutRatioList { get; set; }
        public List<double> GenerationMaximalPayoutRatioList { get; set; }
        public List<double> ConsumptionRangeRatioList{ get; set; }
        /// <summary>
        /// Starts empty; FirstYear reads it by index and needs more than twelve entries to give a
        /// non-zero result.
        /// </summary>
        public List<double> MonthlyResults { get; set; }
        /// <summary>
        /// the payout of the first year
        /// </summary>
        public double FirstYear
        {
            get
            {
                double rate = 0;
                // Strictly more than twelve entries are needed; with a null list or twelve or
                // fewer entries the property returns 0.
                if (MonthlyResults != null && MonthlyResults.Count > 12)
                {
                    for (int i = 0; i < 12; i++)
                    {
                        rate += MonthlyResults.ElementAt(i);
                    }
                    // The first-month entry is scaled up to a full month by dividing by its
                    // proportion, with a factor of 1 when that proportion is 0, then scaled by the
                    // twelfth month's proportion and added. Example: proportion 0.5, entry 0 worth
                    // 10, twelfth proportion 0.5 adds 10 / 0.5 * 0.5 = 10.
                    float calculatedMonthProportion = Calculator.GetFirstMonthPorportion() == 0 ? 1 : 1 / Calculator.GetFirstMonthPorportion();
                    rate += (MonthlyResults.ElementAt(0) * calculatedMonthProportion) * Calculator.GetTwelvethMonthPorportion();
                }
                return rate;
            }
        }
        /// <summary>
        ///  constructor
        /// </summary>
        /// <param name="calculator">TariffCalculator</param>
        public Incentives(TariffCalculator calculator)
        {
            // Calculator has to be set before the rate lookups below, because they read
            // Calculator.InstalledCapacity and Calculator.IsDebugging.
            Calculator = calculator;
            // Components and every MonthlyBreakdown entry are sized by the calculator's extended
            // time frame in months; MonthlyBreakdown gets one entry per production tariff model.
            Components = new IncentiveConcepts(calculator.ExtendedCalculationTimeFrameInMonths);

            MonthlyBreakdown = new IncentiveConcepts[calculator.ProductionTariffList.ProductionTariffModels.Count];
            MonthlyResults = new List<double>();
            for (int i = 0; i < MonthlyBreakdown.Length; i++)
            {
                MonthlyBreakdown[i] = new IncentiveConcepts(calculator.ExtendedCalculationTimeFrameInMonths);
            }

            FeedInCalculationRateList = new List<double>();
            ConsumptionCalculationRateList = new List<double>();
            GenerationCalculationRateList = new List<double>();

            FeedInMaximalPayoutRatioList = new List<double>();
            ConsumptionMaximalPayoutRatioList = new List<double>();
            GenerationMaximalPayoutRatioList = new List<double>();
            ConsumptionRangeRatioList = new List<double>();

            // Each model contributes, in this order, a rate and a maximal payout ratio for
            // feed-in, consumption and generation, then one consumption range ratio.
            foreach (ProductionTariffModel ptm in calculator.ProductionTariffList.ProductionTariffModels)
            {
                FeedInCalculationRateList.Add(GetRate(ptm.FeedInTariff, ptm.Zoning));
                ConsumptionCalculationRateList.Add(GetRate(ptm.ConsumptionTariff, ptm.Zoning));
                GenerationCalculationRateList.Add(GetRate(ptm.GenerationTariff, ptm.Zoning));

                FeedInMaximalPayoutRatioList.Add(GetMaximalPayoutRatio(ptm.FeedInTariff, ptm.Zoning));
                ConsumptionMaximalPayoutRatioList.Add(GetMaximalPayoutRatio(ptm.ConsumptionTariff, ptm.Zoning));
                GenerationMaximalPayoutRatioList.Add(GetMaximalPayoutRatio(ptm.GenerationTariff, ptm.Zoning));

                ConsumptionRangeRatioList.Add(GetConsumptionRate(ptm.ConsumptionTariff));
            }
        }
        /// <summary>
        /// to get maximal payout ratio
        /// </summary>
        /// <param name="tariff">the tariff model instance</param>
        /// <param name="zoning">zoning bool value</param>
        /// <returns>the maximal payout ratio</returns>
        public double GetMaximalPayoutRatio(TariffVm tariff, bool zoning)
        {
            // A tariff without range values imposes no cap and yields a ratio of 1.
            if (tariff.RangeValues.Count == 0) return 1;

            double val = 0;
            var ordered = OrderRangeValues(tariff.RangeValues);
            // Walks entries in Key order while the installed capacity is strictly above the Key,
            // keeping the Range of the last one passed, a percentage turned into a fraction on
            // return. Example: keys 0, 10, 30 with ranges 100, 80, 60 and capacity 20 pass keys 0
            // and 10, giving 80 / 100 = 0.8; a capacity at or below the first key returns 0.
            for (int i = 0; i < ordered.Count() && Calculator.InstalledCapacity > ordered.ElementAt(i).Key; i++)
            {
                val = ordered.ElementAt(i).Range;
            }
            return val / 100;
        }
        /// <summary>
        /// to order the range values
        /// </summary>
        /// <param name="rangeValues">the range values</param>
        /// <returns>the ordered range values</returns>
        public IOrderedEnumerable<ProductionTariffRangeValues> OrderRangeValues(List<ProductionTariffRangeValues> rangeValues)
        {
            // OrderBy is stable, so sorting by Range and then by Key yields Key order with ties on
            // Key kept in ascending Range order. The result is a deferred query, sorted again each
            // time it is enumerated or indexed with ElementAt.
            return rangeValues.OrderBy(a => a.Range).OrderBy(a => a.Key);
        }
        /// <summary>
        /// to get rate
        /// </summary>
        /// <param name="tariff">the tariff model instance</param>
        /// <param name="zoning">zoning bool value</param>
        /// <returns>the rate of the TariffCalculator instance</returns>
        public double GetRate(TariffVm tariff, bool zoning)
        {
            // No range values means no rate, so 0 is returned before zoning is considered.
            if (tariff.RangeValues.Count == 0)
                return 0;

            // Zoning blends every band the capacity covers; without it a single band's Value is
            // taken.
            if (zoning)
            {
                return GetZoningRate(tariff);
            }

            return GetRangeRate(tariff);
        }
        /// <summary>
        /// to get range rate
        /// </summary>
        /// <param name="tariff">the tariff model instance</param>
        /// <returns>the range rate of the TariffCalculator instance</returns>
        public double GetRangeRate(TariffVm tariff)
        {
            var ordered = OrderRangeValues(tariff.RangeValues);

            double val = 0;
            // Picks the Value of the highest Key strictly below the installed capacity. Example:
            // keys 0 and 10 with values 0.12 and 0.09 give 0.12 for capacity 8 and for exactly 10,
            // and 0.09 for 11; a capacity not above the first key leaves 0.
            for (int i = 0; i < ordered.Count() && Calculator.InstalledCapacity > ordered.ElementAt(i).Key; i++)
            {
                val = ordered.ElementAt(i).Value;
            }
            if (Calculator.IsDebugging)
            {
                Console.WriteLine("this rate range : " + val);
            }
            return val;
        }
        /// <summary>
        /// to get zoning rate
        /// </summary>
        /// <param name="tariff">the tariff model instance</param>
        /// <returns>the zoning rate of the TariffCalculator instance</returns>
        public double GetZoningRate(TariffVm tariff)
        {
            var ordered = OrderRangeValues(tariff.RangeValues);
            List<double> installations = new List<double>();
            double val = 0;
            // Band i spans capacity from its Key to the next Key; its width is the whole band once
            // the capacity passes the next Key, otherwise only the part below the capacity, never
            // negative. Dividing widths by the total capacity makes the sum a capacity-weighted
            // average of band values.
            for (int i = 0; i < ordered.Count(); i++)
            {
                double keyRange;
                if (i + 1 < ordered.Count())
                {
                    // Example: keys 0, 10, 40 with values 0.12, 0.10, 0.08 and capacity 25 give
                    // widths 10, 15 and 0, proportions 0.4 and 0.6, and a rate of 0.048 + 0.06 =
                    // 0.108.
                    keyRange = Calculator.InstalledCapacity > ordered.ElementAt(i + 1).Key ? ordered.ElementAt(i + 1).Key - ordered.ElementAt(i).Key : Math.Max(0, Calculator.InstalledCapacity - ordered.ElementAt(i).Key);
                }
                else
                {
                    // The last band has no upper Key, so it takes all capacity above its own Key.
                    keyRange = Math.Max(0, Calculator.InstalledCapacity - ordered.ElementAt(i).Key);
                }

                // InstalledCapacity is the divisor, so it has to be positive for the proportions
                // to be finite.
                double proportion = keyRange / Calculator.InstalledCapacity;
                double result = proportion * ordered.ElementAt(i).Value;

                installations.Add(result);
                val += result;
                if (Calculator.IsDebugging)
                {
                    Console.WriteLine("this keyRange : " + keyRange + ", proportion : " + proportion + ", result : " + result);
                }
            }

            if (Calculator.IsDebugging)
            {
                Console.WriteLine("this rate zoning: " + val);
                // Prints one scaled yield value per month, taking the month count from the
                // simulation results held by ModelClass.Instance.
                for (int i = 0; i < ModelClass.Instance.Result.SimulationResults.SpezJahresErtrag.MonthlyValuesSI.Count(); i++)
                {
                    Console.WriteLine("zoning " + i + " : " + Calculator.EnergyYieldMonthlyInKWhproKWp[i] / 3600000);
                }
            }
            return val;
        }
        /// <summary>
        /// to get consumption rate
        /// </summary>
        /// <param name="tariff">the tariff model instance</param>
        /// <returns>the consumption rate of the TariffCalculator instance</returns>
        public double GetConsumptionRate(TariffVm tariff)
        {
            var ordered = OrderRangeValues(tariff.RangeValues);
            List<double> rangeModel = new List<double>();
            double val = 0;
            double keyRange = 0;
            double proportion = 0;
            double minPoint = 0;
            // Widths are measured on Range in Key order: from the entry's own Range when it is
            // negative, else from 0, up to the next entry's Range; the last entry's width is
            // simply its own Range.
            for (int i = 0; i < ordered.Count(); i++)
            {
                minPoint = ordered.ElementAt(i).Range > 0 ? 0 : ordered.ElementAt(i).Range;

                if (i + 1 < ordered.Count())
                {
                    keyRange = ordered.ElementAt(i + 1).Range - minPoint;
                    minPoint = ordered.ElementAt(i + 1).Range;
                }
                else
                {
                    keyRange = ordered.ElementAt(i).Range - 0;
                }

                // Both branches give 0 for a zero width; any other width is read as a percentage
                // and divided by 100, then subtracted from 1.
                proportion = keyRange == 0 ? keyRange : keyRange / 100;

                double result = 1 - proportion;

                rangeModel.Add(result);
                val += result;
                if (Calculator.IsDebugging)
                {
                    Console.WriteLine("this keyRange : " + keyRange + ", proportion : " + result + ", result : " + result);
                }
            }
            // The result is the mean over entries, or 0 for a tariff with no range values.
            // Example: Ranges -10 then 20 give widths 30 and 20, results 0.7 and 0.8, and a mean
            // of 0.75.
            val = rangeModel.Count > 0 ? val / rangeModel.Count : 0;
            return val;
        }
        /// <summary>
        /// to make some debugs whenting
        /// </summary>
        public void Debug()
        {
            Console.WriteLine("---tariff debug incentive---");

            for (int i = 0; i < MonthlyResults.Count; i++)
            {
                // Wraps the running index onto 0..11 from StartingMonth, so with StartingMonth 10
                // entries 0, 1, 2 print as months 10, 11, 0.
                int month = (Calculator.StartingMonth + i) % 12;
                Console.WriteLine("this payout of --" + i + "-- month with index " + month + " : " + MonthlyResults.ElementAt(i));
            }
            Console.WriteLine("----this feedin first year : " + Components.FeedIn.FirstYear + "---");
            for (int i = 0; i < Components.FeedIn.Monthly.Length; i++)
            {
                Console.WriteLine("this feedin --" + i + "--: " + Components.FeedIn.Monthly[i]);
            }
            Console.WriteLine("----end feedin---");

            Console.WriteLine("----this consumption first year : " + Components.Consumption.FirstYear + "---");
            for (int i = 0; i < Components.Consumption.Monthly.Length; i++)
            {
                Console.WriteLine("this consumption --" + i + "--: " + Components.Consumption.Monthly[i]);
            }
            Console.WriteLine("----end consumption---");

            Console.WriteLine("----this generation first year : " + Components.Generation.FirstYear + "---");
            for (int i = 0; i < Components.Generation.Monthly.Length; i++)
            {
                Console.WriteLine("this generation --" + i + "--: " + Components.Generation.Monthly[i]);
            }
            Console.WriteLine("----end generation---");

            Console.WriteLine("----this direct sale of power first year : " + Components.DirectSaleOfPower.FirstYear + "---");
            for (int i = 0; i < Components.DirectSaleOfPower.Monthly.Length; i++)
            {
                Console.WriteLine("this direct sale of power --" + i + "--: " + Components.DirectSaleOfPower.Monthly[i]);
            }


            // Lists each model's feed-in range entries in the same order the rate lookups read
            // them.
            foreach (ProductionTariffModel ptm in Calculator.ProductionTariffList.ProductionTariffModels)
            {
                var ordered = OrderRangeValues(ptm.FeedInTariff.RangeValues);

                foreach (ProductionTariffRangeValues a in ordered)
                {
                    Console.WriteLine("this range : " + a.Range + ", key : " + a.Key + " , val :" + a.Value);
                }
            }
            Console.WriteLine("this firstYear : " + FirstYear);
        }
    }
}
