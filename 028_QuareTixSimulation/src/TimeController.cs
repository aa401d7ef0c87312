using System;
using System.Collections.Generic;
using System.Text;
using System.Globalization;
using System.Runtime;

namespace QuareTix.Simulation
{
    /// <summary>
    /// Controls the time of the simulation. Its performing step width
    /// depending on the convergence. Step width can be changed also with a function, which returns the next step size.
    /// </summary>
    internal class TimeController
    {
        // variables buffering static values - better performance
        private static int cYearLength = 365 * 24 * 60 * 60;
        /// <summary>
        /// Offsets are cumulative seconds at the start of each month for a 365-day year, so index m
        /// holds the start of month m+1; February is always 28 days. Example: index 2 is 59 days,
        /// which is 1 March.
        /// </summary>
        private static int[] aDaysInMonth = { 0, 31 * 24 * 3600, 59 * 24 * 3600, 90 * 24 * 3600, 120 * 24 * 3600, 151 * 24*3600,
                                              181 * 24 * 3600,212 * 24 *3600, 243 * 24 * 3600, 273 * 24 * 3600, 304 * 24 * 3600, 334 * 24 * 3600};
        private static int daylength = 24 * 60 * 60;
        private static int HourInSeconds = 60 * 60;
        private static int MinuteInSeconds = 60;

        private DataLogger<double> MainTimeColumn;
        private string sPreviousSummaryTime;
        private string sSummaryTime;
        private DataLogger<string> SummaryPreviousTimeColumn;
        private DataLogger<string> SummaryCurrentTimeColumn;
        private double lStartTime = 1.0;
        private double lStopTime = 1.0;
        private double lLogInterval = 1.0;
        private double lMinStepSize;
        private double lMaxStepSize;
        private int? iNumberOfLogIntervals;
        private int? iNumberOfStepsBetweenLogs;
        private double currentTime;
        private double stepSize = 1.0;
        private double lSummaryAusgabe;

        /// <summary>
        /// Controls the time of the simulation. Its performing step width
        /// depending on the convergence. Step width can be changed also with a function, which returns the next step size.
        /// </summary>
        /// <param name="startTime">Start time of the simulation in seconds</param>
        /// <param name="stopTime">Stop time of the simulation in seconds</param>
        /// <param name="logInterval">Interval, where to save the results</param>
        protected internal TimeController(double startTime, double stopTime, double logInterval)
            : this(startTime, stopTime, logInterval, 1.0, logInterval) { }
        /// <summary>
        /// Controls the time of the simulation. Its performing step width
        /// depending on the convergence. Step width can be changed also with a function, which returns the next step size.
        /// </summary>
        /// <param name="startTime">Start time of the simulation in seconds</param>
        /// <param name="stopTime">Stop time of the simulation in seconds</param>
        /// <param name="logInterval">Interval, where to save the results</param>
        /// <param name="minStepSize">minimal allowed stepsize</param>
        /// <param name="maxStepSize">maximum allowed stepsize</param>
        protected internal TimeController(double startTime, double stopTime, double logInterval, double minStepSize, double maxStepSize)
        {
            this.lStartTime = startTime;
            this.lStopTime = stopTime;
            this.lLogInterval = logInterval;
            this.lMinStepSize = minStepSize;
            this.lMaxStepSize = maxStepSize;
        }

        /// <summary>
        /// holds the previous string value of time till the calculation is done for the next value that will be logged.
        /// </summary>
        internal string Von
        {
            get { return sPreviousSummaryTime; }
        }

        /// <summary>
        /// holds the current string value of time that will be logged.
        /// </summary>
        internal string Bis
        {
            get { return sSummaryTime; }
        }

        /// <summary>The time, when the simulation starts
        /// </summary>
        public double StartTime
        {
            get { return lStartTime; }
        }

        /// <summary>
        /// The time, when the simulation stops
        /// </summary>
        public double StopTime
        {
            get { return lStopTime; }
        }

        /// <summary>
        /// The interval, where the results will be logged
        /// </summary>
        public double LogInterval
        {
            get { return lLogInterval; }
        }

        /// <summary>
        /// The minimal allowed step size
        /// </summary>
        public double MinStepSize
        {
            get { return lMinStepSize; }
        }

        /// <summary>
        /// The maximal allowed step size
        /// </summary>
        public double MaxStepSize
        {
            get { return lMaxStepSize; }
        }

        /// <summary>
        /// The computed number of the time logs in the simulation
        /// </summary>
        public int NumberOfLogintervals
        {
            get
            {
                if (iNumberOfLogIntervals == null)
                {
                    // Example: start 0, stop 3600, interval 900 gives ceil(4)+1 = 5 log points,
                    // the start time included. The value is cached on first use, so later changes
                    // to the limits are not seen.
                    double dTemp = (StopTime - StartTime) / LogInterval;
                    int iTemp = (int)Math.Ceiling(dTemp);
                    iNumberOfLogIntervals = iTemp + 1;
                }
                return (int)iNumberOfLogIntervals;
            }
        }

        /// <summary>
        /// The computed number of steps between two log intervals
        /// </summary>
        public int NumberOfStepsBetweenLogs
        {
            get
            {
                if (iNumberOfStepsBetweenLogs == null)
                {
                    // Upper bound of steps between two logs if every step were at the minimum
                    // size. Example: 900 / 60 gives 15+1 = 16.
                    double dTemp = LogInterval / lMinStepSize;
                    int iTemp = (int)Math.Ceiling(dTemp);
                    iNumberOfStepsBetweenLogs = iTemp + 1;
                }
                return (int)iNumberOfStepsBetweenLogs;
            }
        }

        /// <summary>
        /// The actual time of the simulation
        /// </summary>
        public double Time { get { return currentTime; } }

        /// <summary>
        /// The actual time the simulation is targeting
        /// </summary>
        public double EndOfStepTime { get { return (currentTime + stepSize); } }

        /// <summary>
        /// Debugging property, which can help you to understand
        /// stepsize changes
        /// </summary>
        public double StepSize { get { return stepSize; } }

        /// <summary>
        /// If this flag is set, stepsize can be progressively reduced
        /// to avoid divergence
        /// </summary>
        public bool CanReduceStepSize
        {
            get
            {
                if (stepSize > lMinStepSize)
                {
                    return true;
                }
                return false;
            }
        }


        /// <summary>
        /// Checks the time settings, creates the time loggers and sets the initial values.
        /// </summary>
        public void Initialise() {
            // Later code divides by lLogInterval and lMinStepSize and adds whole log intervals, so
            // an empty time span, a log interval longer than the span, or a minimum step longer
            // than the log interval is rejected here.
            if (lStopTime <= lStartTime || lLogInterval > (lStopTime - lStartTime) || lMinStepSize > lLogInterval)
            {
                throw new SimulationException("Chosen Logintervall or minimal time step is to large for the simulation time span specified" +
                    "\r\nStart time: " + lStartTime +
                    "\r\nStop time: " + lStopTime +
                    "\r\nLogintervall: " + lLogInterval +
                    "\r\nMinimal time step: " + lMinStepSize);
            }

            // Time starts one log interval before the start time, so the first step lands on the
            // first log point; a maximum step longer than the log interval would overshoot it and
            // every later log point.
            currentTime = lStartTime - lLogInterval;
            lSummaryAusgabe = StartTime;
            stepSize = Math.Min(lMaxStepSize, lLogInterval);
            MainTimeColumn = new DataLogger<double>(NumberOfLogintervals);
            SummaryPreviousTimeColumn = new DataLogger<string>(NumberOfLogintervals);
            SummaryCurrentTimeColumn = new DataLogger<string>(NumberOfLogintervals);
            sSummaryTime = FormatTime(currentTime);
        }

        /// <summary>
        /// The function calculates the time of the actual simulation step
        /// If the value for current time plus computed step size is larger than
        /// the value for the actual log interval the actual log interval will be set
        /// to the actual log interval plus log interval 
        /// </summary>
        internal void TimePlusOneTimeStep()
        {
            currentTime += stepSize;

            // lSummaryAusgabe is the next log point. It moves forward by one interval once it has
            // been reached, so steps are clipped to land on it exactly.
            if (lSummaryAusgabe <= currentTime) lSummaryAusgabe += lLogInterval;

            sSummaryTime = FormatTime(currentTime);
        }


        /// <summary>
        /// If the function will be called, flag for step change is set successfully and
        /// the maximum allowed stepsize is not exceded, the new step size will be set
        /// </summary>
        internal void RaiseStepSize(out double? nextStepSize, double maxNextStepSize)
        {
            nextStepSize = null;
            if (stepSize < lMaxStepSize)
            {
                stepSize *= 2; //Pulls up actual step size if successfully and not already maximum reached
            }
            if (stepSize > lMaxStepSize)
            {
                stepSize = lMaxStepSize; //Cut back Pulls up if actual step size is too large
            }

            // limit the step size based off the desired next expected step size
            if (maxNextStepSize < stepSize)
            {
                stepSize = maxNextStepSize;
            }

            // The raised step is clipped so it ends on the next log point. The step it would have
            // taken comes back in nextStepSize, so the caller can resume at that size after
            // logging.
            if ((currentTime + stepSize) > lSummaryAusgabe)
            {
                nextStepSize = stepSize;
                stepSize = lSummaryAusgabe - currentTime; //the remaining time to the next value that will be logged will be adjusted to the actual stepsize
            }
            else {
                double Rest = lSummaryAusgabe - (currentTime + stepSize);
                // A gap shorter than the minimum step would otherwise force an undersized step
                // just before the log point, so it is folded into this step instead.
                if (Rest > 0.0 && Rest < lMinStepSize) //within the minstepsize tolerance until a logging will be done, than the actual logging will be the next
                    stepSize += lSummaryAusgabe - (currentTime + stepSize);      //Steps are summarized

            }
        }

        /// <summary>
        /// If the function will be called and flag for step change is set successfully,
        /// then the maximum allowed stepsize will not be excceded and step size
        /// will be increased
        /// </summary>
        /// <param name="nStepsize">new computed step size</param>
        internal void RaiseStepSize(double nStepsize)
        {
            // The requested size is held between lMinStepSize and lMaxStepSize before it is
            // aligned to the next log point.
            if (nStepsize > lMinStepSize)
                stepSize = nStepsize;
            else stepSize = lMinStepSize;

            if (stepSize > lMaxStepSize)
                stepSize = lMaxStepSize;



            if ((currentTime + stepSize) > lSummaryAusgabe)
                stepSize = lSummaryAusgabe - currentTime; //the remaining time to the next value that will be logged will be adjusted to the actual stepsize
            else
            {
                double Rest = lSummaryAusgabe - (currentTime + stepSize);
                if (Rest > 0.0 && Rest < lMinStepSize) //within the minstepsize tolerance until a logging will be done, than the actual logging will be the next
                    stepSize += lSummaryAusgabe - (currentTime + stepSize);      //Steps are summarized


            }
        }

        /// <summary>
        /// If the function is called the actual stepsize will be halved
        /// </summary>
        internal void ReduceStepSize()
        {
            // Halving only happens above the minimum, and the result is clamped back to the
            // minimum, so stepSize never drops below lMinStepSize here.
            if (stepSize > lMinStepSize) //minimum stepsize is reached?
            {
                stepSize /= 2; //reduces actual step size, when above the minimum
                if (stepSize < lMinStepSize) //minimum stepsize is reached?
                    stepSize = lMinStepSize; //sets the minimum stepsize
            }
        }

        /// <summary>
        /// If the function is called the actual stepsize will decreased
        /// if the requested step size is greater or equal to the minimal 
        /// step size
        /// </summary>
        internal void ReduceStepSize(double requestedStepSize)
        {
            if (requestedStepSize > stepSize)
                Console.WriteLine("Test");

            if (requestedStepSize > lMinStepSize) //minimum stepsize is reached?
            {
                stepSize = requestedStepSize; //reduces actual step size, when above the minimum
                // This check has no Rest > 0 guard, so a step that overshoots the log point is
                // also pulled back to end on it.
                if ((lSummaryAusgabe - (currentTime + stepSize)) < lMinStepSize)
                    stepSize += (lSummaryAusgabe - (currentTime + stepSize));
            }
            else
            {
                stepSize = lMinStepSize;
            }
        }


        /// <summary>
        /// This methode will clear the the output lines before the first iteration
        /// </summary>
        internal void ClearLoggings()
        {
            sPreviousSummaryTime = FormatTime(currentTime);
        }

        /// <summary>
        /// Logs the current time and the previous and current time strings
        /// </summary>
        /// <returns>Actual time of simulation as an invariant culture string</returns>
        internal string Logging()
        {
            MainTimeColumn.Log(currentTime);
            SummaryPreviousTimeColumn.Log(sPreviousSummaryTime);
            SummaryCurrentTimeColumn.Log(sSummaryTime);
            // The current label becomes the "previous" label of the next logged row, so each row
            // shows the span since the previous log.
            sPreviousSummaryTime = sSummaryTime;
            return (currentTime).ToString(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Creates an output text string of all logged times.
        /// </summary>
        /// <returns>The logged times as one separated string, or "" when nothing was logged</returns>
        protected internal string ReturnDataAsString()
        {
            if (MainTimeColumn == null) return "";
            StringBuilder resultBuilder = new StringBuilder();
            foreach (double df in MainTimeColumn.Data)
            {
                resultBuilder.Append(Convert.ToString(df, CultureInfo.InvariantCulture) + ",");
            }
            // The single trailing comma is removed; with nothing logged there is none to remove.
            if (resultBuilder.Length > 0) resultBuilder.Remove(resultBuilder.Length - 1, 1);
            return resultBuilder.ToString();
        }

        /// <summary>
        /// Creates a double output array of all logged times.
        /// </summary>
        /// <returns>double[]{{dZeit0, dZeit1, dZeit2, ..., dZeitComputed}</returns>
        protected internal double[] ReturnDataAsDoubleArray()
        {
            if (MainTimeColumn == null) return new double[0];

            double[] result = new double[MainTimeColumn.Data.Count];
            int loop = 0;
            foreach (double df in MainTimeColumn.Data)
            {
                result[loop] = df;
                loop++;
            }
            return result;
        }

        /// <summary>
        /// Creates an output cell with three lines. First line contains the previous time strings, 
        /// second line the current time strings, third line the time steps as doubles.
        /// </summary>
        /// <param name="startRows">Offset</param>
        /// <returns>cell with doubles and strings</returns>
        protected internal List<object[]> ReturnDataAsArray(int startRows)
        {
            List<object[]> results = new List<object[]>();
            // Each row holds startRows blank cells, then a label, then one cell per logged time,
            // so all three rows have the same width.
            object[] row = new object[MainTimeColumn.Data.Count + startRows + 1];

            for (int i = 0; i < startRows; i++)
            {
                row[i] = "";
            }

            row[startRows] = "PreviousTime";
            int loop = startRows + 1;
            foreach (string s in SummaryPreviousTimeColumn.Data)
            {
                row[loop] = s;
                loop++;
            }
            results.Add(row);

            row = new object[MainTimeColumn.Data.Count + startRows + 1];
            for (int i = 0; i < startRows; i++)
            {
                row[i] = "";
            }

            row[startRows] = "CurrentTime";
            loop = startRows + 1;
            foreach (string s in SummaryCurrentTimeColumn.Data)
            {
                row[loop] = s;
                loop++;
            }
            results.Add(row);

            row = new object[MainTimeColumn.Data.Count + startRows + 1];
            for (int i = 0; i < startRows; i++)
            {
                row[i] = "";
            }

            row[startRows] = "UnixTime";
            loop = startRows + 1;
            foreach (double d in MainTimeColumn.Data)
            {
                row[loop] = d;
                loop++;
            }
            results.Add(row);

            return results;
        }


        /// <summary>
        /// Splits a time in seconds into whole years and the remaining seconds within the year.
        /// </summary>
        /// <param name="t">time in seconds</param>
        /// <param name="rest">remaining seconds within the year</param>
        /// <returns>years</returns>
        internal int Year(double t, out double rest)
        {
            double restTime = t;
            int years = 0;
            while (restTime < 0.0)
            {
                restTime += cYearLength;
                years++;
            }
            // For negative t, years counts the whole years added to reach a non-negative rest, and
            // it is subtracted here, so t = -10 gives realyears -1 and rest cYearLength - 10.
            int realyears = (int)(restTime /cYearLength) - years;
            restTime -= (realyears + years) * cYearLength;
            rest = restTime;
            return realyears;
        }

        /// <summary>
        /// Computing from time step in seconds to month of the year.
        /// </summary>
        /// <param name="moment">time steps in seconds</param>
        /// <returns>months</returns>
        internal int Month(double moment)
        {
            double rest;
            Year(moment, out rest);

            //find out which month it is

            int retVal = 1;

            while (retVal <= 11 && rest >= TimeController.aDaysInMonth[retVal])
            {
                retVal++;
            }
            return retVal;
        }

        /// <summary>
        /// Computing from time step in seconds to day of the year
        /// </summary>
        /// <param name="moment">time steps in seconds</param>
        /// <returns>day</returns>
        internal int DayOfTheYear(double moment)
        {
            double mY = 0;
            Year(moment, out mY);
            return ((int)(mY / (TimeController.daylength)) + 1);

        }

        internal int DayOfSimulation(double moment)
        {
            double mY = 0;
            int DayOfYear = Year(moment, out mY);
            // Whole years count as 365 days each, matching cYearLength.
            return ((int)(mY / (TimeController.daylength)) + 1) + 365*DayOfYear;

        }

        /// <summary>
        /// Computing from time step in seconds to day of the month.
        /// </summary>
        /// <param name="moment">time steps in seconds</param>
        /// <returns>day</returns>
        internal int DayOfTheMonth(double moment)
        {
            double rest;
            Year(moment, out rest);

            // Month re-runs Year on a remainder that already lies inside the year, so it is not
            // changed again.
            int mMonth = Month(rest);
            rest -= TimeController.aDaysInMonth[mMonth - 1];
            return ((int)(rest / (TimeController.daylength)) + 1);

        }

        /// <summary>
        /// Computing from time step in seconds to hour
        /// </summary>
        /// <param name="moment">time steps in seconds</param>
        /// <returns>hour</returns>
        internal int Hour(double moment)
        {
            double secondsInYear;
            Year(moment, out secondsInYear);
            int secondsOfDay;
            // The DivRem remainder only fits int while the seconds within a year stay below
            // int.MaxValue, and the seconds within a year always do.
            Math.DivRem((int)Math.Round(secondsInYear, 0), TimeController.daylength, out secondsOfDay);
            return (int)Math.Floor((double)secondsOfDay / (TimeController.HourInSeconds));
        }

        /// <summary>
        /// Computing from time step in seconds to minutes
        /// </summary>
        /// <param name="moment">time steps in seconds</param>
        /// <returns>minute</returns>
        internal int Minute(double moment)
        {

            double secondsInYear;
            Year(moment, out secondsInYear);
            int secondsOfHour;
            // Taking seconds modulo an hour gives the minute from the year remainder, with no need
            // to go through days first.
            Math.DivRem((int)Math.Round(secondsInYear, 0), TimeController.HourInSeconds, out secondsOfHour);
            return (int)Math.Floor((double)secondsOfHour / (TimeController.MinuteInSeconds));

        }

        /// <summary>
        /// Computing from time step in seconds to seconds
        /// </summary>
        /// <param name="moment">time steps in seconds</param>
        /// <returns>second</returns>
        internal int Second(double moment)
        {
            double secondsInYear;
            Year(moment, out secondsInYear);

            int secondsOfMinute;
            Math.DivRem((int)Math.Round(secondsInYear, 0), TimeController.MinuteInSeconds, out secondsOfMinute);
            return secondsOfMinute;
        }

        /// <summary>
        /// Computing the day, month, hour, minute and second from dZeit time step
        /// Saves the computed values into a string "dd-MM-hh-mm-ss"
        /// </summary>
        /// <param name="c">time in seconds</param>
        /// <returns>string</returns>
        private string FormatTime(double c)
        {
            int lNumMonths, lNumDaysOfMonth, lNumHoursOfDay, lNumMinutesOfHour, lNumSecondsOfMinute;

            // Fractional seconds are dropped, so labels only resolve to whole seconds.
            double t = Math.Truncate(c); //full numbers
            lNumMonths       = this.Month(t);            //month calculation
            lNumDaysOfMonth  = this.DayOfTheMonth(t);
            lNumHoursOfDay   = this.Hour(t);
            lNumMinutesOfHour= this.Minute(t);
            lNumSecondsOfMinute = this.Second(t);

            return TwoDigits(lNumDaysOfMonth) + "-" + TwoDigits(lNumMonths) + "-" + TwoDigits(lNumHoursOfDay) 
                   + "-" + TwoDigits(lNumMinutesOfHour) + "-" + TwoDigits(lNumSecondsOfMinute);          //read out the string
        }

        /// <summary>
        /// If number i lower than 10 than this function will add a 0 before. Used for DateTime representation.
        /// </summary>
        /// <param name="i">was zu korrigieren ist</param>
        /// <returns>korrigierter wert</returns>
        private string TwoDigits(int i)
        {
           return string.Format("{0:00}", i);
        }

        #region Flags


        /// <summary>
        /// Returns true if the given time lies before the end of the current step
        /// </summary>
        public bool BeforeEndOfStep(double t)
        {
            // This is strict, so a time equal to EndOfStepTime counts as outside the current step.
            return (t < currentTime + stepSize);
        }
        #endregion
    }

}
