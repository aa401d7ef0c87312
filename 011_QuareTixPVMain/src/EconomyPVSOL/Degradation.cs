/*
 * Builds one monthly degradation curve for the whole PV generator and derives a first-year mean
 * from it. Each module field's monthly degradation is weighted by that field's share of total
 * generator power. The constructor fills Monthly before FirstYear, because the yearly average
 * reads Monthly. The shared TariffCalculator sets the month count for both the curve and the
 * feed-in array.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.EconomyPVSOL
{
    public class Degradation
    {
        private TariffCalculator calculator;
        public Degradation(TariffCalculator calculator)
        {
            this.calculator = calculator;
            // Must run before getYearlyDegradation, which reads Monthly and would find it null
            // otherwise.
            Monthly = GetMonthlyDegradation();
            FirstYear = getYearlyDegradation();
            // Sized to the extended time frame and left at zero; nothing in this class writes to
            // it.
            NetzeinspeisungImErstenJahr = new double[calculator.ExtendedCalculationTimeFrameInMonths];
        }

        public List<double> Monthly { get; set; }
        public double FirstYear { get; set; }

        public double[] NetzeinspeisungImErstenJahr { get; set; }

        public List<double> GetMonthlyDegradation()
        {
            int timeFrame = calculator.ExtendedCalculationTimeFrameInMonths;

            double[] Module = new double[timeFrame];
            List<List<double>> valuesAllModuleAreas = new List<List<double>>();

            double gesLeistung = ModelClass.Instance.PVModule.GesamtGeneratorleistung;
            //
            // Schritt 1: Degradationstabelle für alle Modulfelder erstellen 
            // Schritt 2: Ertragsanteil für jedes Jahres berechnen
            // Schrittt 3: Ertragsanteile für alle Felder aufaddieren
            //



            foreach (ModuleArea module in ModelClass.Instance.PVModule.Modulfelder)
            {
                // Monthly-step table for this field over the full extended years; row 0 is never
                // read, so rows 1 to timeFrame become months 1 to timeFrame.
                DataTable table = new Moduldegradation(module, Moduldegradation.Schrittweite.Monatlich).GenerateDataTable(calculator.ExtendedCalculationTimeFrameFullInYears);
                List<double> moduleAreaYears = new List<double>();

                for (int i = 1; i < timeFrame + 1; i++)
                {
                    // Column 1 holds a percentage; dividing by 100 turns 99.5 into 0.995.
                    double degradationInMonth = Convert.ToDouble(table.Rows[i][1]) / 100;
                    moduleAreaYears.Add(degradationInMonth);
                    // Weighted by power share: fields of 6 and 4 out of 10 at 0.995 and 0.990 give
                    // 0.995·0.6 + 0.990·0.4 = 0.993 for that month.
                    Module[i - 1] = Module[i - 1] + degradationInMonth * (module.Generatorleistung / gesLeistung);
                }
                valuesAllModuleAreas.Add(moduleAreaYears);
            }
            return Module.ToList();
        }

        public double getYearlyDegradation()
        {
            double ret = 0;

            // Averages months 1 to 12 only when more than twelve months exist; with exactly twelve
            // or fewer the result stays 0.
            if (Monthly.Count > 12)
            {
                for (int i = 0; i < 12; ++i)
                {
                    ret += Monthly[i];
                }

                ret /= 12;
            }

            return ret;
        }

        /// <summary>
        /// Writes every monthly factor with its index, then FirstYear, to the console.
        /// </summary>
        public void Debug()
        {
            for (int i = 0; i < Monthly.Count; ++i)
            {
                Console.WriteLine("i: " + i + " => " + Monthly.ElementAt(i));
            }
            Console.WriteLine("FirstYear: " + FirstYear);

        }
    }
}
