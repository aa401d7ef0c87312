/*
 * Holds monthly savings and the monthly electricity costs before, and groups both into yearly
 * sums. The energy rate is copied from the calculator's demand tariff once, at construction. Both
 * monthly lists start empty for callers to fill. The per-year properties recompute their sums on
 * every read.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.EconomyPVSOL
{
    public class Savings
    {
        public TariffCalculator Calculator;
        public Savings(TariffCalculator calculator)
        {
            this.Calculator = calculator;
            // Read once; later changes to the calculator's energy tariff do not reach EnergyRate.
            EnergyRate = calculator.DemandTariff.EnergyTariff;
            MonthlyResults = new List<double>();
            ElectricityCostsBefore = new List<double>();
        }

        public double EnergyRate { get; set; }

        public List<double> MonthlyResults { get; set; }

        public List<double> ElectricityCostsBefore { get; set; }

        public List<double> ElectricityCostsBeforePerYear
        {
            get
            {
                return getSummPerYear(ElectricityCostsBefore);
            }
        }

        public List<double> SavingsPerYear
        {
            get
            {
                return getSummPerYear(MonthlyResults);
            }
        }

        /// <summary>
        /// Groups months into consecutive twelve-month buckets, starting with one zero bucket, so
        /// an empty list returns [0]. A bucket opens only when a further value arrives, so 30
        /// months give three buckets of 12, 12 and 6 months. At most 21 buckets are kept. When
        /// month 253 would open a 22nd year, the loop stops and drops it and all later values.
        /// </summary>
        private List<double> getSummPerYear(List<double> monthly)
        {
            List<double> savings = new List<double>();
            savings.Add(0.0);
            int currentYear = 0;
            int month = 0;
            double monthValue;
            foreach (double value in monthly)
            {
                monthValue = (double)value;
                if (month == 12)
                {
                    if (currentYear == 20)
                    {
                        break;
                    }

                    month = 0;
                    savings.Add(0);
                    currentYear++;
                }

                savings[currentYear] += monthValue;
                month++;
            }

            return savings;
        }

        public double FirstYear
        {
            get
            {
                double ret = 0;
                // Requires at least twelve results; with fewer it returns 0 instead of a partial
                // sum.
                if (MonthlyResults != null && MonthlyResults.Count > 11)
                {
                    for (int i = 0; i < 12; ++i)
                    {
                        ret += MonthlyResults.ElementAt(i);
                    }
                }
                return ret;
            }
        }
        /// <summary>
        /// Prints each monthly saving with its index, then the first-year total, to the console.
        /// </summary>
        public void Debug()
        {
            Console.WriteLine("Savings:");


            for (int i = 0; i < MonthlyResults.Count; ++i)
            {
                Console.WriteLine("i: " + i + " => " + MonthlyResults.ElementAt(i));
            }
            Console.WriteLine("FirstYear: " + FirstYear + " Try: " + 234);

        }
    }// class
}// namespace
