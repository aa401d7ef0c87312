/*
 * Turns hourly irradiance into a one-minute series by sampling random clearness transitions from
 * tables. Initialise loads three tables from text files beside the executable. SimulateTimeStep
 * forces 60-second steps, waits for all five inputs, and calls HourlySpreader at each full hour
 * and on the first computed step. HourlySpreader classifies the day from its hourly clearness
 * ratios, draws a 60-minute clearness chain and scales it against the clear-sky minute curve so
 * the minute values average to the hourly input. LastKt carries the chain across hours, and each
 * step outputs the entry for its minute.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Diagnostics;
using System.Runtime.CompilerServices;

using QuareTix.Simulation;
using QuareTix.SimulationLibrary;

namespace QuareTix.SimulationGeneral
{
    public class MinuteSplitter: Component
    {
        //	Statusvariablen deklarieren
        public StateVariable<string> WeatherSituation;
        public StateVariable<double> HourOfYear;
        public StateVariable<double> ktCurrent;
        public StateVariable<double> ExecutionTime;

        /// <summary>
        /// Indexed as [weather state][clearness row in 0.01 steps][column]. The first index follows
        /// the SunState order Cloudy, Sunny, Unsettled.
        /// </summary>
        private double[][][] TsList;
        /// <summary>
        /// The 60 output values of the current hour. KtDayProfile holds the matching clearness
        /// values and doubles as the marker that no hour has been spread yet.
        /// </summary>
        private double[] JoOutAct;
        private double[] KtDayProfile;
        private Random RadDayRand;
        /// <summary>
        /// Last clearness value of the Markov-style chain. It is kept between hours so a new hour
        /// continues where the previous one ended; 0 means not yet seeded.
        /// </summary>
        private double LastKt;

        // Ports
        public AveragePort Einstrahlung;

        public Port<double> ClearSky;
        public Port<double[]> EinstrahlungenTag;
        public Port<double[]> ClearSkyDinH;
        public Port<double[]> ClearSkyHinMin;
        public AveragePort EinstrahlungMinOut;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public MinuteSplitter(string name, SimulationInfo info)
            : base(name, info)
        {
            // Unseeded, so two runs with the same inputs give different minute series.
            RadDayRand = new Random();
            LastKt = 0.0;

            // state variables
            WeatherSituation = new StateVariable<string>(this, "Wetterlagenname", info);
            HourOfYear = new StateVariable<double>(this, "Aktuelle Stunde", info);
            ktCurrent = new StateVariable<double>(this, "Aktueller Kt Wert", info);
            ExecutionTime = new StateVariable<double>(this, "Gesamt-Rechenzeit Einstrahlungsverteiler [ms]", info);

            // Ports
            Einstrahlung = new AveragePort(this, "Summe Globalstrahlung", info, RadiationContext.Instance, PortClassification.Input);
            EinstrahlungenTag = new Port<double[]>(this, "Tagesverlauf der Einstrahlung (Stundenwerte)", info, UnspecificContext.Instance, PortClassification.Input);
            ClearSky = new Port<double>(this, "Einstrahlung in einer wolkenfreien Stunde", info, RadiationContext.Instance, PortClassification.Input);
            ClearSkyDinH = new Port<double[]>(this, "Einstrahlungsverlauf in einem wolkenfreien Tag", info, UnspecificContext.Instance, PortClassification.Input);
            ClearSkyHinMin = new Port<double[]>(this, "Einstrahlungsverlauf in einer wolkenfreien Stunde", info, UnspecificContext.Instance, PortClassification.Input);
            EinstrahlungMinOut = new AveragePort(this, "Einstrahlung Output nach Zufallsreihe", info, RadiationContext.Instance, PortClassification.Output);
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override void Initialise()
        {
            base.Initialise();

            // Zufallsreihen für alle Wolkenklassen einlesen
            TsList = ReadMinuteSplitByKT();

            ExecutionTime.Value = 0;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
        {
            // Gesteuerter Zeitschritt
            if (info.StepSize != 60)
            {
                // Any step size other than 60 seconds is refused, and a 60-second step is
                // requested for both this and the next step.
                requestedStepSize = 60;
                requestedNextStepSize = 60;
                return SimulationStatus.NoProgress;
            }

            // Prüfen, ob alle Daten anliegen
            if (!EinstrahlungenTag.NewValueAvailable) return SimulationStatus.NoProgress;
            if (!ClearSkyDinH.NewValueAvailable) return SimulationStatus.NoProgress;
            if (!ClearSkyHinMin.NewValueAvailable) return SimulationStatus.NoProgress;
            if (!Einstrahlung.NewValueAvailable) return SimulationStatus.NoProgress;
            if (!ClearSky.NewValueAvailable) return SimulationStatus.NoProgress;

            // Timer functions must be on top of step
            int currentTimestamp = (int)info.SimulationTime;
            // Truncates the simulation time to whole seconds and clamps negative times to zero so
            // the modulo arithmetic below stays in range.
            if (currentTimestamp < 0) currentTimestamp = 0;

            // New Hour starting below, Rad Spreader
            if (currentTimestamp % 3600 < 10.0 / 60.0)
            {
                // The timestamp is an int, so the condition below 1/6 holds only when the
                // timestamp is an exact multiple of 3600. Example: 7200 gives hour 2, while 7260
                // does not trigger.
                HourOfYear.Value = NextHour(currentTimestamp);

                // Spread Hourly Data
                HourlySpreader();
            }

            // Covers a run whose first computed step does not fall on a full hour, so the arrays
            // are filled before they are indexed.
            if (KtDayProfile == null)
            {
                // Spread Hourly Data
                HourlySpreader();
            }

            // Minute within the hour, 0 to 59. Example: 7385 % 3600 = 185, and 185 / 60 = 3.
            int CurrentMinuteOfHour = Math.Max(0, (currentTimestamp % 3600) / 60);

            EinstrahlungMinOut.NewValue = JoOutAct[CurrentMinuteOfHour];
            ktCurrent.Value = KtDayProfile[CurrentMinuteOfHour];

            return SimulationStatus.OK;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private int NextHour(int timestamp)
        {
            return timestamp / 3600;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void HourlySpreader()
        {
            double[] TStfbMeteo = EinstrahlungenTag.NewValue;
            double[] ClearSkyyDay = ClearSkyDinH.NewValue;

            // Stundenklarheit Profil bestimmen
            double[] KtDay = GetkT(TStfbMeteo, ClearSkyyDay);

            // get mean and daily variation
            double KtDayMean = GetMeankT(KtDay);
            // Mean ratio of each hour's clearness to the previous hour's. Values near 1 mean a
            // steady day, which GetSunState needs to call a day sunny.
            double KtDayDiv = GetKTRatio(KtDay);

            // Wetterlage bestimmen
            SunState SunCurrent = GetSunState(KtDayMean, KtDayDiv);
            // Stores the day of year together with the classified state as readable text.
            WeatherSituation.Value = info.DayOfYear(info.SimulationTime) + ": " + SunCurrent.ToString();

            // Tagesverlauf Ausgabedaten bestimmen

            double ClearSky = this.ClearSky.NewValue;
            double CurrentEinstrahlung = Einstrahlung.NewValue;
            double[] ClearSkyCurrentHour = ClearSkyHinMin.NewValue;

            // Clearness of the current hour. It selects the sampling distribution in GetRandRatio,
            // while the chain itself starts from LastKt.
            double KtCurrentFirst = GetkT(CurrentEinstrahlung, ClearSky);
            double[] KtMinProfile = PickRandomMinuteKtProf(CurrentEinstrahlung, KtDay, KtCurrentFirst, SunCurrent, TsList, RadDayRand, ref LastKt);

            // normalize Profile
            double Kt60 = RandRatioProfileCorr(KtMinProfile, ClearSkyCurrentHour);

            // Kt60 is the mean of clearness times clear-sky over the hour. Dividing the hourly
            // input by it makes the 60 outputs average exactly to CurrentEinstrahlung. If Kt60 is
            // 0, every output is 0.
            double p = (Kt60 > 0) ? (CurrentEinstrahlung / Kt60) : 0;

            JoOutAct = new double[60];
            KtDayProfile = new double[60];
            for (int iIdx = 0; iIdx < 60; iIdx++)
            {
                JoOutAct[iIdx] = KtMinProfile[iIdx] * ClearSkyCurrentHour[iIdx] * p;
                KtDayProfile[iIdx] = KtMinProfile[iIdx];
            }
        }

        private enum SunState { Cloudy, Sunny, Unsettled }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double[] GetkT(double[] g, double[] gC)
        {
            // Reads the first 24 entries of both arrays, so both inputs must hold at least 24
            // hourly values.
            double[] returnArray = new double[24];
            for (int iHourIdx = 0; iHourIdx < 24; iHourIdx++)
            {
                returnArray[iHourIdx] = GetkT(g[iHourIdx], gC[iHourIdx]);
            }
            return returnArray;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double GetkT(double g, double gC)
        {
            double kt = 0;
            // No irradiance or no clear-sky reference gives 0. Ratios above 2 are replaced by 1:
            // g=300 and gC=100 gives 3, which becomes 1, whereas g=150 and gC=100 stays 1.5.
            if (g <= 0)
            {
                kt = 0;
            }
            else
            {
                if (gC <= 0)
                {
                    kt = 0;
                }
                else
                {
                    kt = g / gC;
                }
            }
            if (kt > 2)
            {
                kt = 1;
            }
            return kt;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double GetMeankT(double[] ktList)
        {
            int idxSum = 0;
            double meankT = 0.0;
            foreach (double d in ktList)
            {
                // Only positive hours count, which excludes night hours. If no hour is positive,
                // the result is 0.
                if (d > 0)
                {
                    idxSum++;
                    meankT += d;
                }
            }
            if (idxSum > 0)
            {
                meankT /= (1.0 * idxSum);
            }
            return meankT;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double GetKTRatio(double[] ktList)
        {
            int idxSum = 0;
            double ktRatio = 0.0;
            for (int iIdx = 1; iIdx < 24; iIdx++)
            {
                // Only pairs where both neighbouring hours are positive are averaged. Example: kt
                // values 0.4, 0.5 and 0.6 give (1.25 + 1.2) / 2 = 1.225.
                if (ktList[iIdx] > 0 && ktList[iIdx - 1] > 0)
                {
                    idxSum++;
                    ktRatio += ktList[iIdx] / ktList[iIdx - 1];
                }
            }
            if (idxSum > 0)
            {
                ktRatio /= (1.0 * idxSum);
            }
            return ktRatio;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double GetFirstValidKt(double[] ktList)
        {
            foreach (double d in ktList)
            {
                if (d > 0)
                {
                    return d;
                }
            }
            return 0.0;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static SunState GetSunState(double KtMean, double KtDiv)
        {
            // The checks run in order: a mean below 0.5 is Cloudy, a mean of at least 0.8 with a
            // mean hourly ratio below 1.045 is Sunny, and anything else is Unsettled.
            if (KtMean < 0.5) return SunState.Cloudy;
            else if (KtMean >= 0.8 && KtDiv < 1.045) return SunState.Sunny;
            else return SunState.Unsettled;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double GetRandRatio(double kt, SunState SunHour, Random RadDayRand)
        {
            // The default is the mean of two uniform draws, which peaks at 0.5. Each later
            // matching block overrides the earlier one: for kt 0.6 on an Unsettled day the uniform
            // draw is replaced by the last block.
            double r = (RadDayRand.NextDouble() + RadDayRand.NextDouble()) / 2.0;

            if (kt >= 0.5 && kt < 0.9)
            {
                r = RadDayRand.NextDouble();
            }
            if (kt >= 0.9 && SunHour != SunState.Unsettled)
            {
                r = (RadDayRand.NextDouble() + RadDayRand.NextDouble() + RadDayRand.NextDouble()) / 3.0;
            }
            if (kt >= 0.5 && kt <= 0.8 && SunHour == SunState.Unsettled)
            {
                // Shifting by 0.5 and wrapping negatives back into [0,1) moves the peak of the
                // two-draw mean to the ends near 0 and 1. This favours extreme entries of the
                // cumulative table.
                r = (RadDayRand.NextDouble() + RadDayRand.NextDouble()) / 2.0 - 0.5;
                if (r < 0)
                {
                    r++;
                }
            }
            return r;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double[] PickRandomMinuteKtProf(double CurrentEinstrahlung, double[] KtDay, double KtCurrent, SunState SunHour, double[][][] TsList, Random RadDayRand, ref double lastKt)
        {
            double[] ret = new double[60];

            // A near-zero hourly input yields an all-zero profile, and lastKt is left unchanged
            // for the next hour.
            if (Math.Abs(CurrentEinstrahlung - 0) < 0.001)
            {
                for (int i = 0; i < 60; i++)
                {
                    ret[i] = 0;
                }
            }
            else
            {
                if (lastKt == 0)
                {
                    // Seeds the chain from the first positive hourly clearness of the day. If
                    // there is none, it stays 0 and the check in the loop resets it to 1.
                    lastKt = GetFirstValidKt(KtDay);
                }
                if (lastKt > 1.5)
                {
                    lastKt = 1;
                }

                for (int iMin = 0; iMin < 60; iMin++)
                {
                    if (lastKt < 0.02)
                    {
                        lastKt = 1;
                    }

                    // normalized length of firstKt (only one mulitplication/division)
                    int kT_length_idx = (int)Math.Floor(lastKt / 0.01);

                    // return random value
                    double randomDummy = GetRandRatio(KtCurrent, SunHour, RadDayRand);

                    // return first value smaller than kT_length_use
                    for (int j = 1; j < 200; j++)
                    {
                        // Treats the row as a cumulative distribution and takes the first column j
                        // from 1 to 199 that exceeds the draw. The next clearness is then
                        // (j-1)*0.01, so j=58 gives 0.57. If no column exceeds the draw, the
                        // minute stays 0 and lastKt is kept.
                        if (randomDummy < TsList[(int)SunHour][kT_length_idx][j])
                        {
                            ret[iMin] = lastKt;
                            lastKt = (j - 1.0) * 0.01;
                            if (lastKt > 1.5)
                            {
                                lastKt = 1;
                            }
                            break;
                        }
                    }
                }
            }

            return ret;
        }
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double RandRatioProfileCorr(double[] ktProfOrg, double[] ktProfNew)
        {
            double corrSum = 0.0;
            for (int iIdx = 0; iIdx < 60; iIdx++)
            {
                // Both arrays must hold at least 60 entries. The result is the average of the
                // elementwise products over the hour.
                corrSum += ktProfOrg[iIdx] * ktProfNew[iIdx];
            }

            return corrSum / (60.0);
        }
        /// <summary>
        /// read the correlation arrays from files and write them to a list
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private static double[][][] ReadMinuteSplitByKT()
        {
            // create filename
            // get current directory
            String currentDir = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;

            // Each file is read from the application base directory (the executable directory; under
            // Mono the process is the runtime itself), not the working directory.
            String[] files = new String[] { "Ts_mischlage.txt", "Ts_sonnig.txt", "Ts_wechselhaft.txt" };
            // Each line becomes one row of doubles split on semicolons and parsed with invariant
            // culture. Any field that does not parse, including an empty line, makes Double.Parse
            // throw during Initialise.
            char splitChar = Convert.ToChar(";");

            List<double[][]> MinTs = new List<double[][]>();
            foreach (String file in files)
            {
                // set index idx of time series list
                int idx;
                // The index chosen from the name equals the file's position in the array, which
                // puts the tables in the same order as the SunState values.
                if (file.Contains("mischlage"))
                {
                    idx = 0;
                }
                else if (file.Contains("sonnig"))
                {
                    idx = 1;
                }
                else
                {
                    idx = 2;
                }

                // Read file of one time series
                String[] tsFileLines = File.ReadAllLines(currentDir + files[idx]);

                List<double[]> tsOneFile = new List<double[]>();

                foreach (String line in tsFileLines)
                {
                    string[] stringValues = line.Split(splitChar);

                    double[] doubleValues = new double[stringValues.Length];

                    int iIdx = 0;
                    foreach (String doubleAsString in stringValues)
                    {
                        doubleValues[iIdx] = Double.Parse(doubleAsString, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture);
                        iIdx++;
                    }
                    tsOneFile.Add(doubleValues);
                }

                MinTs.Add(tsOneFile.ToArray());
            }

            return MinTs.ToArray();
        }
    }
}
