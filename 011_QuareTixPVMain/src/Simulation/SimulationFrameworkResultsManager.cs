/*
 * Turns per-step simulation loggings into yearly and monthly result values, and exports the same
 * loggings as a semicolon-separated table. CalculateResults goes through every result group and
 * calls each delegate in its DirectResultsList with the group's loggings, the shared time array
 * and a target result. It then runs CalculateDerivedResults, which derived classes override. The
 * Calculate* methods here match that delegate shape; they pick one or several loggings and reduce
 * them with the GetResult* helpers, which all place a step into a month by comparing its time with
 * the monthEndTimes table. ExportCsv builds a DataTable from the same groups through the shared
 * dataTable field and AddColumnToDataTable, and WriteDataToFile writes any such table to disk.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation.Simulation;
using System.IO;
using System.Data;

namespace QuareTix.PV.Main.Simulation
{

    /// <summary>
    /// Basisklasse, welche die Verwaltung der Ergebnisse des Simulationsframeworks aufnimmt
    /// </summary>
    public abstract class SimulationFrameworkResultsManager : IDisposable
    {
        #region Fields

        /// <summary>
        /// Tabelle mit den Simulationszeitpunkten die das Monatsende bilden
        /// </summary>
        private readonly double[] monthEndTimes =
            {
                0, 2678400, 5097600, 7776000,
                10368000, 13046400, 15638400, 18316800,
                20995200, 23587200, 26265600, 28857600,
                31536000
            };

        /// <summary>
        /// Enthält die Simulationsmeldungen
        /// </summary>
        protected List<string> meldungen;

        /// <summary>
        /// Enthält die Simulationsergebnisse
        /// </summary>
        protected List<SimulationManagerResult> resultGroups;

        /// <summary>
        /// Zwischenergebnis vom Typ Energie
        /// </summary>
        protected SimulationResult zwischenE = new SimulationResult(Quantity.Energie);

        #endregion

        #region Properties

        /// <summary>
        /// Die Ergebnisklasse
        /// </summary>
        public SimulationResults Results { get; protected set; }

        /// <summary>
        /// Die Simulationsmeldungen
        /// </summary>
        public List<string> Meldungen
        {
            // Returns the list object itself; assigning a new list replaces it, and anyone still
            // holding the old reference keeps the old messages.
            get { return meldungen; }
            set { meldungen = value; }
        }

        /// <summary>
        /// Die Monatsendzeiten
        /// </summary>
        public double[] MonthEndTimes
        {
            // Hands out the table array itself. readonly only stops the field from being
            // reassigned, so a caller that writes into this array changes the month bucketing of
            // every GetResult* method on this instance.
            get { return monthEndTimes; }
        }

        /// <summary>
        /// Die Gruppen der Ergebnisse
        /// </summary>
        public List<SimulationManagerResult> ResultGroups
        {
            // Read-only view of the protected field, which nothing in this class fills. A derived
            // class must assign resultGroups before CalculateResults, ExportCsv or Dispose,
            // because all three dereference it.
            get { return resultGroups; }
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Berechnung der davon abgeleiteten Ergebnisse in Form von Summen
        /// </summary>
        public virtual void CalculateDerivedResults()
        {
        }

        /// <summary>
        /// Berechnung der Meldungen
        /// </summary>
        public virtual List<SimulationsMeldung> SetMeldungen()
        {
            // The base version returns a fresh empty list, so callers can iterate the result
            // without a null check; derived managers override it to report their own messages.
            return new List<SimulationsMeldung>();
        }

        /// <summary>
        /// Erstellung des Mittelwerts
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="yearlyValue">Ausgabewert für das Jahr</param>
        /// <param name="monthlyValues">Ausgabwerte für jeden Monat</param>
        /// <param name="hourlyValues">Ausgabwerte für jede Stunde</param>
        protected void GetResultAverage(double[] values, double[] time, out double yearlyValue, out double[] monthlyValues,
                                        out List<double> hourlyValues)
        {
            // Time-weighted mean. Each value is multiplied by the length of the step ending at its
            // time, and the products are summed per month and for the year. Each sum is then
            // divided by the length of that month or of the year in seconds. values must be at
            // least as long as time and hold at least one entry, time should be ascending, and
            // there may be at most 8760 steps.
            yearlyValue = 0;
            monthlyValues = new double[12];
            // The hourly list always has 8760 slots, one per step index, whatever the number of
            // steps passed in.
            hourlyValues = new List<double>();
            for (int i = 0; i < 8760; i++)
            {
                hourlyValues.Add(0);
            }

            // Holds the length of the current step; after the loop it still holds the length of
            // the final step.
            var duration = 1.0;

            for (int i = 0; i < time.Length; i++)
            {
                // The first step counts from time zero. With hourly steps time[0] is 3600, so its
                // duration is 3600 too; every later step uses the gap to the previous time.
                duration = i > 0 ? time[i] - time[i - 1] : time[i];

                // The yearly integral takes every step, including times at or below 0 or past
                // 31536000 that no month bucket accepts.
                yearlyValue = yearlyValue + values[i] * duration;

                // Each bucket is the half-open range (start, end], so a step stamped exactly
                // 2678400 (31 days of 86400 s) belongs to January, not February. The ranges do not
                // overlap, so at most one of the twelve independent tests fires per step.
                if (time[i] > monthEndTimes[0] && time[i] <= monthEndTimes[1])
                {
                    monthlyValues[0] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[1] && time[i] <= monthEndTimes[2])
                {
                    monthlyValues[1] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[2] && time[i] <= monthEndTimes[3])
                {
                    monthlyValues[2] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[3] && time[i] <= monthEndTimes[4])
                {
                    monthlyValues[3] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[4] && time[i] <= monthEndTimes[5])
                {
                    monthlyValues[4] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[5] && time[i] <= monthEndTimes[6])
                {
                    monthlyValues[5] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[6] && time[i] <= monthEndTimes[7])
                {
                    monthlyValues[6] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[7] && time[i] <= monthEndTimes[8])
                {
                    monthlyValues[7] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[8] && time[i] <= monthEndTimes[9])
                {
                    monthlyValues[8] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[9] && time[i] <= monthEndTimes[10])
                {
                    monthlyValues[9] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[10] && time[i] <= monthEndTimes[11])
                {
                    monthlyValues[10] += values[i] * duration;
                }

                if (time[i] > monthEndTimes[11] && time[i] <= monthEndTimes[12])
                {
                    monthlyValues[11] += values[i] * duration;
                }
                // The slot is chosen by step number i, not by an hour worked out from time; more
                // than 8760 steps throw ArgumentOutOfRangeException.
                hourlyValues[i] += values[i] * duration;
            }

            hourlyValues[0] = values[0] * duration;

            // Divides by the full year span of 31536000 s. Example: a constant 5 over 8760 hourly
            // steps gives 8760 × 5 × 3600 / 31536000 = 5.
            yearlyValue = yearlyValue / (monthEndTimes[monthEndTimes.Length - 1] - monthEndTimes[0]);
            for (int i = 0; i < 12; i++)
            {
                // Each month is divided by its own length, for example January by 2678400, so a
                // constant input gives that same constant for every month.
                monthlyValues[i] = monthlyValues[i] / (monthEndTimes[i + 1] - monthEndTimes[i]);
            }

            for (int a = 0; a < 8760; a++)
            {
                // Turns each step's value × seconds back into a per-hour figure; with hourly steps
                // this returns the original value.
                hourlyValues[a] = hourlyValues[a] / 3600;
            }
        }

        /// <summary>
        /// Erstellung des letzten Werts
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="yearlyValue">Ausgabewert für das Jahr</param>
        /// <param name="monthlyValues">Ausgabwerte für jeden Monat</param>
        /// <param name="hourlyValues">Ausgabwerte für jede Stunde</param>
        protected void GetResultLast(double[] values, double[] time, out double yearlyValue, out double[] monthlyValues,
                                     out List<double> hourlyValues)
        {
            // For each month, keeps the value at the last step whose time falls in it; later steps
            // overwrite earlier ones, so time must be ascending. Months with no step stay 0, and
            // the hourly list comes back as all zeros.
            monthlyValues = new double[12];
            hourlyValues = new List<double>();

            for (int a = 0; a < 8760; a++)
            {
                hourlyValues.Add(0);
            }

            for (int i = 0; i < time.Length; i++)
            {
                if (time[i] > monthEndTimes[0] && time[i] <= monthEndTimes[1])
                {
                    monthlyValues[0] = values[i];
                }

                if (time[i] > monthEndTimes[1] && time[i] <= monthEndTimes[2])
                {
                    monthlyValues[1] = values[i];
                }

                if (time[i] > monthEndTimes[2] && time[i] <= monthEndTimes[3])
                {
                    monthlyValues[2] = values[i];
                }

                if (time[i] > monthEndTimes[3] && time[i] <= monthEndTimes[4])
                {
                    monthlyValues[3] = values[i];
                }

                if (time[i] > monthEndTimes[4] && time[i] <= monthEndTimes[5])
                {
                    monthlyValues[4] = values[i];
                }

                if (time[i] > monthEndTimes[5] && time[i] <= monthEndTimes[6])
                {
                    monthlyValues[5] = values[i];
                }

                if (time[i] > monthEndTimes[6] && time[i] <= monthEndTimes[7])
                {
                    monthlyValues[6] = values[i];
                }

                if (time[i] > monthEndTimes[7] && time[i] <= monthEndTimes[8])
                {
                    monthlyValues[7] = values[i];
                }

                if (time[i] > monthEndTimes[8] && time[i] <= monthEndTimes[9])
                {
                    monthlyValues[8] = values[i];
                }

                if (time[i] > monthEndTimes[9] && time[i] <= monthEndTimes[10])
                {
                    monthlyValues[9] = values[i];
                }

                if (time[i] > monthEndTimes[10] && time[i] <= monthEndTimes[11])
                {
                    monthlyValues[10] = values[i];
                }

                if (time[i] > monthEndTimes[11] && time[i] <= monthEndTimes[12])
                {
                    monthlyValues[11] = values[i];
                }
            }

            // The yearly value is December's last value, so a series with no step in (28857600,
            // 31536000] reports 0 for the year.
            yearlyValue = monthlyValues[11];
        }

        /// <summary>
        /// Erstellung des maximalen Werts
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="yearlyValue">Ausgabewert für das Jahr</param>
        /// <param name="monthlyValues">Ausgabwerte für jeden Monat</param>
        /// <param name="hourlyValues">Ausgabwerte für jede Stunde</param>
        protected void GetResultMax(double[] values, double[] time, out double yearlyValue, out double[] monthlyValues,
                                    out List<double> hourlyValues)
        {
            // Monthly maxima start from 0, not from the first value. A month with only negative
            // values therefore reports 0, and the yearly value, which is the largest monthly one,
            // is never below 0.
            yearlyValue = 0;
            monthlyValues = new double[12];
            hourlyValues = new List<double>();

            for (int a = 0; a < 8760; a++)
            {
                hourlyValues.Add(0);
            }

            for (int i = 0; i < time.Length; i++)
            {
                if (time[i] > monthEndTimes[0] && time[i] <= monthEndTimes[1])
                {
                    monthlyValues[0] = Math.Max(monthlyValues[0], values[i]);
                }

                if (time[i] > monthEndTimes[1] && time[i] <= monthEndTimes[2])
                {
                    monthlyValues[1] = Math.Max(monthlyValues[1], values[i]);
                }

                if (time[i] > monthEndTimes[2] && time[i] <= monthEndTimes[3])
                {
                    monthlyValues[2] = Math.Max(monthlyValues[2], values[i]);
                }

                if (time[i] > monthEndTimes[3] && time[i] <= monthEndTimes[4])
                {
                    monthlyValues[3] = Math.Max(monthlyValues[3], values[i]);
                }

                if (time[i] > monthEndTimes[4] && time[i] <= monthEndTimes[5])
                {
                    monthlyValues[4] = Math.Max(monthlyValues[4], values[i]);
                }

                if (time[i] > monthEndTimes[5] && time[i] <= monthEndTimes[6])
                {
                    monthlyValues[5] = Math.Max(monthlyValues[5], values[i]);
                }

                if (time[i] > monthEndTimes[6] && time[i] <= monthEndTimes[7])
                {
                    monthlyValues[6] = Math.Max(monthlyValues[6], values[i]);
                }

                if (time[i] > monthEndTimes[7] && time[i] <= monthEndTimes[8])
                {
                    monthlyValues[7] = Math.Max(monthlyValues[7], values[i]);
                }

                if (time[i] > monthEndTimes[8] && time[i] <= monthEndTimes[9])
                {
                    monthlyValues[8] = Math.Max(monthlyValues[8], values[i]);
                }

                if (time[i] > monthEndTimes[9] && time[i] <= monthEndTimes[10])
                {
                    monthlyValues[9] = Math.Max(monthlyValues[9], values[i]);
                }

                if (time[i] > monthEndTimes[10] && time[i] <= monthEndTimes[11])
                {
                    monthlyValues[10] = Math.Max(monthlyValues[10], values[i]);
                }

                if (time[i] > monthEndTimes[11] && time[i] <= monthEndTimes[12])
                {
                    monthlyValues[11] = Math.Max(monthlyValues[11], values[i]);
                }
                // The hourly slot for step i gets the raw value; more than 8760 steps throw.
                hourlyValues[i] += values[i];
            }

            for (int i = 0; i < 12; i++)
            {
                yearlyValue = Math.Max(yearlyValue, monthlyValues[i]);
            }
        }

        /// <summary>
        /// Erstellung der Summe
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="yearlyValue">Ausgabewert für das Jahr</param>
        /// <param name="monthlyValues">Ausgabwerte für jeden Monat</param>
        /// <param name="hourlyValues">Ausgabwerte für jede Stunde</param>
        protected void GetResultSum(double[] values, double[] time, out double yearlyValue, out double[] monthlyValues,
                                    out List<double> hourlyValues)
        {
            // Plain sum per month with no weighting by step length, so the same series sampled
            // twice as often gives twice the sums.
            monthlyValues = new double[12];
            hourlyValues = new List<double>();

            for (int a = 0; a < 8760; a++)
            {
                hourlyValues.Add(0);
            }

            for (int i = 0; i < time.Length; i++)
            {
                if (time[i] > monthEndTimes[0] && time[i] <= monthEndTimes[1])
                {
                    monthlyValues[0] += values[i];
                }

                if (time[i] > monthEndTimes[1] && time[i] <= monthEndTimes[2])
                {
                    monthlyValues[1] += values[i];
                }

                if (time[i] > monthEndTimes[2] && time[i] <= monthEndTimes[3])
                {
                    monthlyValues[2] += values[i];
                }

                if (time[i] > monthEndTimes[3] && time[i] <= monthEndTimes[4])
                {
                    monthlyValues[3] += values[i];
                }

                if (time[i] > monthEndTimes[4] && time[i] <= monthEndTimes[5])
                {
                    monthlyValues[4] += values[i];
                }

                if (time[i] > monthEndTimes[5] && time[i] <= monthEndTimes[6])
                {
                    monthlyValues[5] += values[i];
                }

                if (time[i] > monthEndTimes[6] && time[i] <= monthEndTimes[7])
                {
                    monthlyValues[6] += values[i];
                }

                if (time[i] > monthEndTimes[7] && time[i] <= monthEndTimes[8])
                {
                    monthlyValues[7] += values[i];
                }

                if (time[i] > monthEndTimes[8] && time[i] <= monthEndTimes[9])
                {
                    monthlyValues[8] += values[i];
                }

                if (time[i] > monthEndTimes[9] && time[i] <= monthEndTimes[10])
                {
                    monthlyValues[9] += values[i];
                }

                if (time[i] > monthEndTimes[10] && time[i] <= monthEndTimes[11])
                {
                    monthlyValues[10] += values[i];
                }

                if (time[i] > monthEndTimes[11] && time[i] <= monthEndTimes[12])
                {
                    monthlyValues[11] += values[i];
                }
                // Raw value per step index into the 8760-slot hourly list.
                hourlyValues[i] += values[i];
            }

            // Unlike the average, the yearly sum is rebuilt from the months, so steps at or below
            // 0 or after 31536000 are left out. Example: 2 at time 3600 and 3 at 2678400 both land
            // in January, giving 5 for the month and for the year.
            yearlyValue = 0;
            for (int i = 0; i < 12; i++)
            {
                yearlyValue = yearlyValue + monthlyValues[i];
            }
        }

        /// <summary>
        /// Erstellung der Summe der positiven Werte
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="yearlyValue">Ausgabewert für das Jahr</param>
        /// <param name="monthlyValues">Ausgabwerte für jeden Monat</param>
        /// <param name="hourlyValues">Ausgabwerte für jede Stunde</param>
        protected void GetPositiveResultSum(double[] values, double[] time, out double yearlyValue, out double[] monthlyValues,
                                            out List<double> hourlyValues)
        {
            // Same bucketing as GetResultSum, but only values ≥ 0 are counted; zeros pass the test
            // and add nothing.
            monthlyValues = new double[12];
            hourlyValues = new List<double>();

            for (int a = 0; a < 8760; a++)
            {
                hourlyValues.Add(0);
            }

            for (int i = 0; i < time.Length; i++)
            {
                // Skipping here also leaves the hourly slot of a negative step at 0, so the hourly
                // output shows only the positive part.
                if (values[i] < 0)
                {
                    continue;
                }

                if (time[i] > monthEndTimes[0] && time[i] <= monthEndTimes[1])
                {
                    monthlyValues[0] += values[i];
                }

                if (time[i] > monthEndTimes[1] && time[i] <= monthEndTimes[2])
                {
                    monthlyValues[1] += values[i];
                }

                if (time[i] > monthEndTimes[2] && time[i] <= monthEndTimes[3])
                {
                    monthlyValues[2] += values[i];
                }

                if (time[i] > monthEndTimes[3] && time[i] <= monthEndTimes[4])
                {
                    monthlyValues[3] += values[i];
                }

                if (time[i] > monthEndTimes[4] && time[i] <= monthEndTimes[5])
                {
                    monthlyValues[4] += values[i];
                }

                if (time[i] > monthEndTimes[5] && time[i] <= monthEndTimes[6])
                {
                    monthlyValues[5] += values[i];
                }

                if (time[i] > monthEndTimes[6] && time[i] <= monthEndTimes[7])
                {
                    monthlyValues[6] += values[i];
                }

                if (time[i] > monthEndTimes[7] && time[i] <= monthEndTimes[8])
                {
                    monthlyValues[7] += values[i];
                }

                if (time[i] > monthEndTimes[8] && time[i] <= monthEndTimes[9])
                {
                    monthlyValues[8] += values[i];
                }

                if (time[i] > monthEndTimes[9] && time[i] <= monthEndTimes[10])
                {
                    monthlyValues[9] += values[i];
                }

                if (time[i] > monthEndTimes[10] && time[i] <= monthEndTimes[11])
                {
                    monthlyValues[10] += values[i];
                }

                if (time[i] > monthEndTimes[11] && time[i] <= monthEndTimes[12])
                {
                    monthlyValues[11] += values[i];
                }
                hourlyValues[i] += values[i];
            }

            yearlyValue = 0;
            for (int i = 0; i < 12; i++)
            {
                yearlyValue = yearlyValue + monthlyValues[i];
            }
        }

        /// <summary>
        /// Erstellung der Summe der negativen Werte
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="yearlyValue">Ausgabewert für das Jahr</param>
        /// <param name="monthlyValues">Ausgabwerte für jeden Monat</param>
        protected void GetNegativeResultSum(double[] values, double[] time, out double yearlyValue, out double[] monthlyValues)
        {
            // Counterpart to GetPositiveResultSum for values below 0; it produces no hourly
            // output.
            yearlyValue = 0;
            monthlyValues = new double[12];

            for (int i = 0; i < time.Length; i++)
            {
                if (values[i] >= 0)
                {
                    continue;
                }

                if (time[i] > monthEndTimes[0] && time[i] <= monthEndTimes[1])
                {
                    monthlyValues[0] += values[i];
                }

                if (time[i] > monthEndTimes[1] && time[i] <= monthEndTimes[2])
                {
                    monthlyValues[1] += values[i];
                }

                if (time[i] > monthEndTimes[2] && time[i] <= monthEndTimes[3])
                {
                    monthlyValues[2] += values[i];
                }

                if (time[i] > monthEndTimes[3] && time[i] <= monthEndTimes[4])
                {
                    monthlyValues[3] += values[i];
                }

                if (time[i] > monthEndTimes[4] && time[i] <= monthEndTimes[5])
                {
                    monthlyValues[4] += values[i];
                }

                if (time[i] > monthEndTimes[5] && time[i] <= monthEndTimes[6])
                {
                    monthlyValues[5] += values[i];
                }

                if (time[i] > monthEndTimes[6] && time[i] <= monthEndTimes[7])
                {
                    monthlyValues[6] += values[i];
                }

                if (time[i] > monthEndTimes[7] && time[i] <= monthEndTimes[8])
                {
                    monthlyValues[7] += values[i];
                }

                if (time[i] > monthEndTimes[8] && time[i] <= monthEndTimes[9])
                {
                    monthlyValues[8] += values[i];
                }

                if (time[i] > monthEndTimes[9] && time[i] <= monthEndTimes[10])
                {
                    monthlyValues[9] += values[i];
                }

                if (time[i] > monthEndTimes[10] && time[i] <= monthEndTimes[11])
                {
                    monthlyValues[10] += values[i];
                }

                if (time[i] > monthEndTimes[11] && time[i] <= monthEndTimes[12])
                {
                    monthlyValues[11] += values[i];
                }
            }

            yearlyValue = 0;
            for (int i = 0; i < 12; i++)
            {
                // Each month's negative total becomes a magnitude before it is added to the year.
                // A month with steps -2 and -3 reports 5, and the yearly value is positive as
                // well.
                monthlyValues[i] = Math.Abs(monthlyValues[i]);
                yearlyValue = yearlyValue + monthlyValues[i];
            }
        }

        /// <summary>
        /// Berechnung der einzelnen Werte und Summen
        /// </summary>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <returns></returns>
        public SimulationResults CalculateResults(double[] time)
        {
            // Each entry pairs a target result (Key) with a calculation delegate (Value). The
            // delegate receives every logging of its group plus the time array and writes into the
            // target, so which loggings it reads is decided inside the delegate.
            foreach (var resultGroup in ResultGroups)
            {
                foreach (var resultDic in resultGroup.DirectResultsList)
                {
                    resultDic.Value(resultGroup.Loggings, time, resultDic.Key);
                }
            }

            // Runs only after every direct result has been written, so an override can build
            // derived values from them.
            CalculateDerivedResults();
            // The base class assigns Results only to null in Dispose, so the return value is
            // whatever a derived class stored there.
            return Results;
        }

        /// <summary>
        /// Erstellung der Summe
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        protected void CalculateSum(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Reads only the first logging of the group and ignores any others. The target's
            // monthly array is replaced with a newly built one.
            GetResultSum(values[0].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }

        /// <summary>
        /// Erstellung der Summer der Liste
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        protected void CalculateSumOfList(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Adds each logging's sums onto what the target already holds, without resetting it
            // first. The target's monthly array must already exist with 12 entries, and for a
            // plain total the target must start at zero; a second call on the same target doubles
            // the result.
            foreach (var item in values)
            {
                GetResultSum(item.Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

                resultRef.YearlyValueSI += yearlyValue;
                int i = 0;

                i = 0;
                foreach (var item2 in monthlyValues)
                {
                    var monthlyValue = (double) item2;
                    resultRef.MonthlyValuesSI[i] += monthlyValue;
                    i++;
                }
            }
        }

        /// <summary>
        /// Erstellung der Summe der positiven Werte
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        protected void CalculateSumOfPositiveValues(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Only the first logging is used, and negative steps are dropped, so steps of +4 and
            // -1 give 4.
            GetPositiveResultSum(values[0].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }

        /// <summary>
        /// Erstellung der Summe der negativen Werte
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        protected void CalculateSumOfNegativeValues(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;

            // The first logging's negative steps are reported as a positive magnitude.
            GetNegativeResultSum(values[0].Values, time, out yearlyValue, out monthlyValues);

            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }

        /// <summary>
        /// Erstellung des Mittelwerts
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        protected void CalculateAverage(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Time-weighted mean of the first logging, as computed by GetResultAverage.
            GetResultAverage(values[0].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }

        /// <summary>
        /// Erstellung des maximalen Wertes
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        protected void CalculateMax(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Maximum of the first logging per month and for the year, floored at 0 by
            // GetResultMax.
            GetResultMax(values[0].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

            resultRef.YearlyValueSI = yearlyValue;
            resultRef.MonthlyValuesSI = monthlyValues;
        }

        /// <summary>
        /// Berechnung des spezifischen Ertrags der PV-Anlage
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateSpezJahresErtrag(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Positive sum of the first logging divided by the total generator power from the
            // shared model instance; for example, a yearly 5000 with a power of 5 gives 1000. The
            // target's monthly array is written in place and must already hold 12 entries. A power
            // of 0 makes the double division yield infinity or NaN.
            GetPositiveResultSum(values[0].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

            for (int i = 0; i < 12; i++)
            {
                resultRef.MonthlyValuesSI[i] = monthlyValues[i] / (double) ModelClass.Instance.PVModule.GesamtGeneratorleistung;
            }

            resultRef.YearlyValueSI = yearlyValue / (double) ModelClass.Instance.PVModule.GesamtGeneratorleistung;
        }

        /// <summary>
        /// Berechnung des Flächenbezugs der PV-Anlage
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateFlaechenbezug(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // Sums the first logging and then multiplies by the combined size of all module
            // fields. The result therefore scales with every field in the model, whichever field
            // produced the logging.
            GetResultSum(values[0].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

            double aktuelleGeneratorfläche = 0;
            for (int i = 0; i < ModelClass.Instance.PVModule.Modulfelder.Count; i++)
            {
                // Each field adds module count × MPP voltage × MPP current ÷ efficiency ÷ 1000.
                // Example: 10 modules at 30 V and 10 A with efficiency 0.2 give 10 × 300 / 0.2 /
                // 1000 = 15.
                aktuelleGeneratorfläche +=
                    ModelClass.Instance.PVModule.Modulfelder[i].UsedModulAnzahl *
                    (double) ModelClass.Instance.PVModule.Modulfelder[i].Modul.MPP_Voltage.Value *
                    (double) ModelClass.Instance.PVModule.Modulfelder[i].Modul.MPP_Current.Value /
                    (double) ModelClass.Instance.PVModule.Modulfelder[i].Modul.ModuleEfficiency.Value / 1000;
            }

            for (int i = 0; i < 12; i++)
            {
                // Written into the target's existing monthly array, which must already hold 12
                // entries.
                resultRef.MonthlyValuesSI[i] = monthlyValues[i] * aktuelleGeneratorfläche;
            }

            resultRef.YearlyValueSI = yearlyValue * aktuelleGeneratorfläche;
        }

        /// <summary>
        /// Berechnung des Flächenbezugs der einzelnen Generatoren
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateFlaechenbezugEinzeln(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            // Resets the target first, so repeated calls do not accumulate; then each matching
            // logging adds one weighted sum.
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;

            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;
            foreach (var item in values)
            {
                // Only loggings named SimDict.port_strahlungsEnergieBruttoOut count; all other
                // loggings in the group are skipped.
                if (item.LoggingName != SimDict.port_strahlungsEnergieBruttoOut)
                {
                    continue;
                }

                GetResultSum(item.Values, time, out yearlyValue, out monthlyValues, out hourlyValues);

                // The field is looked up by the logging's Id, so each logging is weighted by the
                // size of its own field only, using the same formula as CalculateFlaechenbezug.
                double aktuelleGeneratorfläche = ModelClass.Instance.PVModule.GetModulfeld(item.Id).UsedModulAnzahl *
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.MPP_Voltage.Value *
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.MPP_Current.Value /
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.ModuleEfficiency.Value / 1000;

                for (int i = 0; i < 12; i++)
                {
                    resultRef.MonthlyValuesSI[i] += monthlyValues[i] * aktuelleGeneratorfläche;
                }

                resultRef.YearlyValueSI += yearlyValue * aktuelleGeneratorfläche;
            }
        }

        /// <summary>
        /// Berechnung des Flächenbezugs der einzelnen Generatoren unter Berücksichtigung des Einstrahlungswirkungsgrads
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateWithWirkungsgradUndFlaechen(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            // Same shape as CalculateFlaechenbezugEinzeln: reset the target, filter by logging
            // name, then add one weighted sum per matching field.
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;

            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            // i follows the foreach position, so values[i] is the current item. It is advanced on
            // both the skip path and the normal path so the two stay aligned.
            int i = 0;
            foreach (var item in values)
            {
                if (item.LoggingName != SimDict.port_strahlungsEnergieBruttoOut)
                {
                    i++;
                    continue;
                }

                GetResultSum(values[i].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);
                i++;

                // Dividing by efficiency and then multiplying by it again cancel out. The factor
                // works out to module count × MPP voltage × MPP current ÷
                // SimulationConstants.E_STC.
                double aktuelleGeneratorfläche = ModelClass.Instance.PVModule.GetModulfeld(item.Id).UsedModulAnzahl *
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.MPP_Voltage.Value *
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.MPP_Current.Value /
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.ModuleEfficiency.Value / SimulationConstants.E_STC *
                                                 (double) ModelClass.Instance.PVModule.GetModulfeld(item.Id).Modul.ModuleEfficiency.Value;

                for (int mi = 0; mi < 12; mi++)
                {
                    resultRef.MonthlyValuesSI[mi] += monthlyValues[mi] * aktuelleGeneratorfläche;
                }

                resultRef.YearlyValueSI += yearlyValue * aktuelleGeneratorfläche;
            }
        }

        /// <summary>
        /// Berechnung des Flächenbezugs der einzelnen Generatoren
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateWithFlaechen(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            // Area-weighted mean over every logging in the group, with no name filter. A first
            // pass adds up the generator area of each logging's field; a second pass adds each
            // logging's sum times its field's share of that total.
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;

            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            int i = 0;
            double gesamtGeneratorfläche = 0;
            // The field index comes from the logging name: the part before the first underscore,
            // with every non-digit removed. For example, "MF2_out" gives 2, which is then used as
            // a position in Modulfelder. A name with no digit there makes Int32.Parse throw
            // FormatException, and a number past the last field fails at the Modulfelder lookup.
            var regex = new System.Text.RegularExpressions.Regex("[^0-9]");
            foreach (SimulationManagerLogging item in values)
            {
                var index = Int32.Parse(regex.Replace(item.LoggingName.Split(Convert.ToChar("_"))[0], ""));
                // Two loggings from the same field add its area twice, and each of them then gets
                // that field's share in the second pass.
                gesamtGeneratorfläche += ModelClass.Instance.PVModule.Modulfelder[index].GetGeneratorfläche();
            }
            foreach (SimulationManagerLogging item in values)
            {
                GetResultSum(values[i].Values, time, out yearlyValue, out monthlyValues, out hourlyValues);
                i++;

                var index = Int32.Parse(regex.Replace(item.LoggingName.Split(Convert.ToChar("_"))[0], ""));
                // Example: fields with areas 10 and 30 and sums 100 and 200 give 100 × 0.25 + 200
                // × 0.75 = 175. A total area of 0 makes the share NaN or infinity.
                double aktuelleGeneratorfläche = ModelClass.Instance.PVModule.Modulfelder[index].GetGeneratorfläche() / gesamtGeneratorfläche;

                for (int mi = 0; mi < 12; mi++)
                {
                    resultRef.MonthlyValuesSI[mi] += monthlyValues[mi] * aktuelleGeneratorfläche;
                }

                resultRef.YearlyValueSI += yearlyValue * aktuelleGeneratorfläche;
            }
        }
        
        /// <summary>
        /// Berechnung der Zyklenbelastung
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateZyklenbelastung(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            // Takes the first logging's last December value through GetResultLast; the target's
            // monthly array is left as all zeros.
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;

            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            var result = values[0].Values;
            GetResultLast(result, time, out yearlyValue, out monthlyValues, out hourlyValues);

            // The target was just reset to 0, so this keeps the value only when it is positive; a
            // zero or negative last value leaves 0.
            if (yearlyValue > resultRef.YearlyValueSI)
            {
                resultRef.YearlyValueSI = yearlyValue;
            }
        }

        /// <summary>
        /// Berechnung der Batterielebensdauer
        /// </summary>
        /// <param name="values">Eingabewerte</param>
        /// <param name="time">Simulationzeitpunkte</param>
        /// <param name="resultRef">Referenz auf die berechneten Ausgabewerte</param>
        public void CalculateBatterieLebensdauer(List<SimulationManagerLogging> values, double[] time, SimulationResult resultRef)
        {
            resultRef.MonthlyValuesSI = new double[12];
            resultRef.YearlyValueSI = 0;

            double yearlyValue;
            double[] monthlyValues;
            List<double> hourlyValues;

            var result = values[0].Values;
            GetResultLast(result, time, out yearlyValue, out monthlyValues, out hourlyValues);
            // The lifetime is the reciprocal of the last December value, passed through Round(2);
            // for example, 0.05 gives 20. A last value of 0 divides to infinity before rounding.
            var temp = (1 / yearlyValue).Round(2);
            resultRef.YearlyValueSI = temp;
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            // Clears and drops the groups and Results. Afterwards CalculateResults and ExportCsv
            // fail on the null field, and a second Dispose fails at Clear, so call this once and
            // last.
            resultGroups.Clear();
            resultGroups = null;
            Results = null;
            // Forces a full garbage collection so the logging arrays just released can be
            // reclaimed right away.
            GC.Collect();
        }
        

        /// <summary>
        /// Table under construction, shared between ExportCsv and AddColumnToDataTable. ExportCsv
        /// replaces it on every call, and AddColumnToDataTable relies on it already being created.
        /// </summary>
        private DataTable dataTable;
        
        /// <summary>
        /// Diese Methode wird genutzt zum Schreiben der Daten der jeweiligen Simulationsergebnisse in eine auszugebene Datei
        /// </summary>
        /// <param name="submittedDataTable">Tabelle die an die Methode übergeben wird, welche die Daten enthält welche in die Datei geschrieben werden</param>
        /// <param name="submittedFilePath">Pfad der Datei, in die die Daten geschrieben werden sollen</param>
        public static void WriteDataToFile(DataTable submittedDataTable, string submittedFilePath)
        {
            Int32 i = 0;
            StreamWriter stream = null;

            // Overwrites any existing file, since append is false, and writes with
            // Encoding.Default.
            stream = new StreamWriter(submittedFilePath, false, System.Text.Encoding.Default);

            // i is declared outside the loop so that afterwards it points at the last column,
            // which is written without a trailing separator. A table with no columns fails at that
            // final write.
            for (i = 0; i < submittedDataTable.Columns.Count - 1; i++)
            {
                stream.Write(submittedDataTable.Columns[i].ColumnName + ";");
            }
            stream.Write(submittedDataTable.Columns[i].ColumnName);
            stream.WriteLine();

            // Each DataRow becomes one line, with its items in the same column order as the
            // header.
            foreach (DataRow row in submittedDataTable.Rows)
            {
                var arr = row.ItemArray;
                for (i = 0; i < arr.Length - 1; i++)
                {
                    // Values are formatted with the current culture, so decimal separators and
                    // number formats follow the machine's settings.
                    stream.Write(Convert.ToString(arr[i], System.Globalization.CultureInfo.CurrentCulture) + ";");
                }
                // Last item of the row, written without a trailing separator, the same way as the
                // header.
                stream.Write(Convert.ToString(arr[i], System.Globalization.CultureInfo.CurrentCulture));
                stream.WriteLine();
            }
            stream.Close();
        }

        /// <summary>
        /// Diese Methode wird genutzt, um die Ergebnisse des Simulationsmanagers in eine Csv-Datei zu exportiern, die dann in der Datenanalyse geöffnet werden kann.
        /// </summary>
        public DataTable ExportCsv(double[] time)
        {
            // Builds a new table on each call. It starts with two text columns for date and time;
            // then, for each group, its exported loggings become number columns followed by its
            // info loggings as text columns.
            dataTable = new DataTable();
            dataTable.Columns.Add(Properties.Resources.RS_Tag, typeof(String));
            dataTable.Columns.Add(Properties.Resources.RS_Stunde, typeof(String));

            foreach (SimulationManagerResult resultManager in resultGroups)
            {
                foreach (SimulationManagerLogging item in resultManager.Loggings)
                {
                    if (item.ExportInCsv)
                    {
                        // A duplicate signal name gets underscores appended by
                        // AddColumnToDataTable rather than being rejected, so column order follows
                        // the loop order.
                        AddColumnToDataTable(item.SignalName, typeof(double));
                    }
                }
                foreach (SimulationManagerInfoLogging item in resultManager.InfoLoggings)
                {
                    AddColumnToDataTable(item.SignalName, typeof(String));
                }
            }

            // The row count comes from the first logging of the first group, so there must be at
            // least one group with one logging. time and every exported series must have at least
            // that many entries.
            int zeitpunkte = resultGroups[0].Loggings[0].Values.Length;
            DateTime referenceDateTime = new DateTime(2013, 1, 1, 0, 0, 0);

            for (int i = 0; i < zeitpunkte; i++)
            {
                var itemArray = new object[dataTable.Columns.Count];
                // One hour is taken off each time stamp before adding it to the fixed reference
                // date: time 3600 maps to that date's midnight and 7200 to 01:00 of the same day.
                var thisDateTime = referenceDateTime.AddSeconds(time[i] - 3600);
                itemArray[0] = String.Format("{0:yyyy-MM-dd}", thisDateTime);
                itemArray[1] = String.Format("{0:HH:mm}", thisDateTime);

                // k starts after the two time columns. It walks the groups in the same order and
                // with the same ExportInCsv test as the column pass, which keeps each value under
                // its own column.
                Int32 k = 2;
                foreach (SimulationManagerResult resultManager in resultGroups)
                {
                    foreach (SimulationManagerLogging item in resultManager.Loggings)
                    {
                        if (item.ExportInCsv)
                        {
                            // Rounded to the logging's own number of decimal places before it goes
                            // into the table.
                            itemArray[k] = Math.Round(item.Values[i], item.DecimalPlaces);
                            k++;
                        }
                    }
                    foreach (SimulationManagerInfoLogging item in resultManager.InfoLoggings)
                    {
                        itemArray[k] = item.Values[i];
                        k++;
                    }
                }

                // If any row is rejected, the whole export returns null instead of a partial
                // table, so callers must check for null.
                try
                {
                    dataTable.Rows.Add(itemArray);
                }
                catch
                {
                    return null;
                }
            }
            return dataTable;
        }

        /// <summary>
        /// Appends one underscore per clash and tries again: with "P" and "P_" already present, a
        /// third "P" becomes "P__".
        /// </summary>
        private void AddColumnToDataTable(string columnName, Type type)
        {
            if (dataTable.Columns.Contains(columnName))
            {
                AddColumnToDataTable(columnName + "_", type);
            }
            else dataTable.Columns.Add(columnName, type);
        }
        #endregion
    }
}
