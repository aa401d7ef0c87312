using System;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// A time series given at sample points x (in units of unit seconds, e.g. 3600 for hours)
    /// with values y, read at simulation times in seconds: the mean of the linear series over one
    /// step of the given length (Interpolation.LinearInterpolation). Before the first sample the
    /// first value holds, after the last sample the last.
    /// </summary>
    internal class Vektor
    {
        private readonly double[] zeiten;
        private readonly double[] werte;
        private readonly double step;

        public Vektor(double[] x, double[] y, double unit, double step)
        {
            // A unit of 0 (parameter not set) means the samples are given in seconds.
            double faktor = unit == 0.0 ? 1.0 : unit;
            zeiten = new double[x.Length];
            for (int i = 0; i < x.Length; i++)
            {
                zeiten[i] = x[i] * faktor;
            }
            werte = y;
            this.step = step;
        }

        /// <summary>Mean value over the step that starts at the simulation time [s].</summary>
        public double CalculateY(double time)
        {
            return Interpolation.LinearInterpolation(zeiten, werte, time, step, double.MaxValue);
        }

        /// <summary>
        /// Time [s] of the first sample after time + offset; the last sample's time when none
        /// follows.
        /// </summary>
        public double NextX(double time, double offset)
        {
            foreach (double x in zeiten)
            {
                if (x > time + offset)
                {
                    return x;
                }
            }
            return zeiten[zeiten.Length - 1];
        }
    }
}
