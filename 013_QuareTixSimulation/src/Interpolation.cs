/*
 * Averages a sampled time series over one simulation step. The Interpolation methods integrate the
 * samples from the step start to the step end, or to the stop time if that comes first, and divide
 * by that length. Each sample is either held until the next one or joined to it by a straight
 * line. The first NoInterpolation overload returns the index it reached, so a caller can pass it
 * back next step. DoubleComparer treats doubles within a relative tolerance as equal.
 */
namespace QuareTix.Simulation
{
	using System;
	using System.Collections.Generic;
	using System.Linq;
	using System.Collections;
	using System.Globalization;
	
	/// <summary>
	/// Hilfsklasse für Interpolation
	/// </summary>
	public static class Interpolation
	{
		/// <summary>
		/// Keine Interpolation. Letzter Wert aus timeLine wird im gesamten Schritt benutzt
		/// </summary>
		/// <param name="timeLine"></param>
		/// <param name="variable"></param>
		/// <param name="lastIndex"></param>
		/// <param name="newLastIndex"></param>
		/// <param name="time"></param>
		/// <param name="stepsize"></param>
		/// <returns></returns>
		public static double NoInterpolation(double[] timeLine, double[] variable ,int lastIndex, out int newLastIndex, double time, double stepsize)
		{
			double simTime = time;
			double end = time + stepsize;

            // The hint is kept only if it does not lie after the step start; otherwise the search
            // restarts at 0 and moves forward while the next sample time is before simTime.
            if (timeLine[lastIndex] > simTime)
            {
                lastIndex = 0;
                while (lastIndex + 1 < timeLine.Length && timeLine[lastIndex + 1] < simTime)
                {
                    lastIndex++;
                    if (lastIndex + 1 == timeLine.Length)
                    {
                        break;
                    }
                }
            }
            List<double> timesteps = new List<double>();
            List<double> values = new List<double>();

            // The step opens with the value in force at lastIndex, and each later sample time
            // before end adds a breakpoint with its own value.
            timesteps.Add(simTime);
            values.Add(variable[lastIndex]);
            if (lastIndex + 1 < timeLine.Length)
            {
                while (timeLine[lastIndex + 1] < end && lastIndex + 1 < timeLine.Length)
                {
                    lastIndex++;
                    timesteps.Add(timeLine[lastIndex]);
                    values.Add(variable[lastIndex]);
                    if (lastIndex + 1 == timeLine.Length)
                    {
                        break;
                    }
                }

            }
            // Each value is weighted by the time until the next breakpoint, and the last one until
            // end. Example: timeLine {0,10,20}, variable {1,3,5}, lastIndex 0, time 5, stepsize 10
            // give breakpoints 5 and 10, so (1*5 + 3*5)/10 = 2 and newLastIndex is 1.
            double averageNo = 0;
            for (int i = 0; i < timesteps.Count; i++)
            {
                if (i + 1 < timesteps.Count)
                {
                    averageNo += values[i] * (timesteps[i + 1] - timesteps[i]);
                }
                else
                {
                    averageNo += values[i] * (end - timesteps[i]);
                }
            }
            newLastIndex = lastIndex;
            return averageNo / stepsize;
		}

        /// <summary>
        /// Keine Interpolation
        /// </summary>
        /// <param name="time"></param>
        /// <param name="variable"></param>
        /// <param name="simTime"></param>
        /// <param name="stepsize"></param>
        /// <param name="simStoptime"></param>
        /// <returns></returns>
        public static double NoInterpolation(double[] time, double[] variable, double simTime, double stepsize, double simStoptime)
        {
            double end = simStoptime;
            double deltaT = stepsize;

            double zwischenergebnis = 0;
            double AbschnittLinks = simTime;
            int time1 = 0;

            // Leaves time1 at the first sample later than simTime, or at the last index if there
            // is none.
            while (time1 < time.Length - 1 && time[time1] <= simTime)
            {
                time1++;
            }
            // A zero-length window returns the value held at simTime instead of averaging.
            if (end - simTime == 0)
            {
                return variable[time[time1] <= simTime ? time1 : Math.Max(time1 - 1, 0)];
            }
            // When simTime precedes the first sample, or the array has one entry, the first value
            // is returned.
            if (time1 == 0) return variable[0];
            do
            {
                // Past the last sample the last value holds. Otherwise the value before time1
                // holds up to the next sample, the step end or the stop time, whichever is
                // nearest.
                if (AbschnittLinks >= time[time.Length - 1])
                {
                    zwischenergebnis += variable[time.Length - 1] * Math.Min(end - AbschnittLinks, simTime + deltaT - AbschnittLinks);
                    AbschnittLinks += Math.Min(end - AbschnittLinks, simTime + deltaT - AbschnittLinks);
                }
                else
                {
                    zwischenergebnis += variable[time1 - 1] * Math.Min(Math.Min(time[time1] - AbschnittLinks, simTime + deltaT - AbschnittLinks), end - AbschnittLinks);
                    AbschnittLinks += Math.Min(Math.Min(time[time1] - AbschnittLinks, simTime + deltaT - AbschnittLinks), end - AbschnittLinks);
                }
                // Reaching a sample time moves time1 on, so the next slice uses the following
                // value.
                if (time1 < time.Length)
                {
                    if (AbschnittLinks >= time[time1])
                    {
                        time1++;
                    }
                }
            } while (AbschnittLinks < simTime + deltaT && AbschnittLinks < end);
            // Divides by the span actually covered, which is shorter than the step when the stop
            // time falls inside it. With the arrays above, simTime 5, stepsize 10 and a later
            // stop, the slices 5..10 and 10..15 give (1*5 + 3*5)/10 = 2.
            return zwischenergebnis / Math.Min(deltaT, end - simTime);
        }
        
		/// <summary>
		/// Berechnung der Zeitlichen durchschnittlichen Temperatur
		/// </summary>
        public static double LinearInterpolation(double[] time, double[] variable, double simTime, double stepsize, double simStoptime)
		{
            double end = simStoptime;
            double deltaT = stepsize;

			double zwischenergebnis = 0;
			double AbschnittLinks = simTime;
            double AbschnittRechts = 0;
            int time1 = 0;
			
			while(time1 < time.Length -1 && time[time1]<= simTime)
			{
				time1++;
			}
            if (end - simTime == 0)
            {
                // Between two samples the point value is read off the line joining them.
                return time1 == 0 || time[time1] <= simTime ? variable[time1] : Linear(variable[time1], variable[time1 - 1], time[time1], time[time1 - 1], simTime);
            }
			if (time1 == 0) return variable[0];
			do
			{
				if(AbschnittLinks >= time[time.Length-1])
				{
                    AbschnittRechts = AbschnittLinks + Math.Min(end - AbschnittLinks, simTime + deltaT - AbschnittLinks);
                    zwischenergebnis += (AbschnittRechts - AbschnittLinks) * variable[time.Length - 1];
					AbschnittLinks = AbschnittRechts;
				}
				else
				{
					// Each slice ends at the nearest of step end, next sample and stop time. Its
					// area is the trapezoid of the interpolated values at both ends, which is
					// exact on a straight segment.
					AbschnittRechts = AbschnittLinks + Math.Min(Math.Min(simTime+stepsize - AbschnittLinks, time[time1] - AbschnittLinks), end - AbschnittLinks);
                    zwischenergebnis += (AbschnittRechts - AbschnittLinks) * (Linear(variable[time1], variable[time1 - 1], time[time1], time[time1 - 1], AbschnittLinks) + Linear(variable[time1], variable[time1 - 1], time[time1], time[time1 - 1], AbschnittRechts)) / 2;
					AbschnittLinks = AbschnittRechts;
				}
				if(time1<time.Length)
				{
					if(AbschnittLinks>=time[time1])
					{
						time1 ++;
					}
				}
			}
            while (AbschnittLinks < simTime + deltaT && AbschnittLinks < end);
            // The same inputs give 5*(2+3)/2 + 5*(3+4)/2 = 30, and 30/10 = 3.
            return zwischenergebnis / Math.Min(deltaT, end - simTime);
		}

        /// <summary>
        /// Wert an einem Punkt zwischen den Zeitlichen Werten durch lineare Interpolation
        /// </summary>
        /// <param name="nextSignal"></param>
        /// <param name="LastSignal"></param>
        /// <param name="nextSignalTime"></param>
        /// <param name="lastSignalTime"></param>
        /// <param name="time"></param>
        /// <returns></returns>
        public static double Linear(double nextSignal, double LastSignal, double nextSignalTime, double lastSignalTime, double time)
        {
            double result = 0;
            // Line through (lastSignalTime, LastSignal) and (nextSignalTime, nextSignal); a time
            // outside that span extrapolates along it.
            result = LastSignal + (time - lastSignalTime) * (nextSignal - LastSignal) / (nextSignalTime - lastSignalTime);
            return result;
        }
	}


	public class DoubleComparer : System.Collections.Generic.IComparer<double>
	{
		private double eps;

		public double Eps
		{
			get { return eps; }
		}

		public DoubleComparer(double eps)
		{
			// eps is a relative tolerance and must lie strictly between 0 and 1.
			if (eps <= 0.0 || eps >= 1.0)
			{
				throw new ArgumentException("The parameter eps has to be between 0.0 and 1.0 (exclusive).");
			}
			this.eps = eps;
		}

		public int Compare(double x, double y)
		{
			double absrel;
			// A near-zero x would inflate the ratio, so the difference is taken relative to y
			// instead. Example: eps 0.01, x 100 and y 100.5 give 0.005, so they compare equal.
			if (Math.Abs(x - 0.0) < eps)
			{
				absrel = Math.Abs((y - x) / y);
			}
			else
			{
				absrel = Math.Abs((x - y) / x);
			}
			if (Math.Abs(absrel) <= eps)
			{
				return 0;
			}
			// Outside the tolerance, culture-invariant ordering decides; it also returns 0 when
			// both are zero and the ratio is NaN.
			return new Comparer(CultureInfo.InvariantCulture).Compare(x, y);
		}
	}
}
