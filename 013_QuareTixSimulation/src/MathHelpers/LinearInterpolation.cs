using System;

namespace QuareTix.Simulation.MathHelpers
{
    /// <summary>
    /// Piecewise linear curve through given points (characteristic curves and tables). The points
    /// are kept sorted by ascending x; outside the points the end segments are extended.
    /// </summary>
    public class LinearInterpolation
    {
        public double[] xWerte;
        public double[] yWerte;

        public LinearInterpolation(double[] x, double[] y)
        {
            if (x == null || y == null || x.Length != y.Length || x.Length == 0)
            {
                throw new ArgumentException("Interpolation needs as many y values as x values, at least one.");
            }
            xWerte = (double[])x.Clone();
            yWerte = (double[])y.Clone();
            Array.Sort(xWerte, yWerte);
        }

        /// <summary>y at x; derived curves may interpolate otherwise.</summary>
        public virtual double GetY(double x)
        {
            return GetLinearY(x);
        }

        /// <summary>y at x on the straight segment between the neighbouring points.</summary>
        public double GetLinearY(double x)
        {
            int n = xWerte.Length;
            if (n == 1)
            {
                return yWerte[0];
            }
            int i = Array.BinarySearch(xWerte, x);
            if (i >= 0)
            {
                return yWerte[i];
            }
            // Index of the segment: the first point right of x, kept inside the point range so
            // that the end segments extend beyond it.
            int right = Math.Min(Math.Max(~i, 1), n - 1);
            int left = right - 1;
            double dx = xWerte[right] - xWerte[left];
            if (dx == 0.0)
            {
                return yWerte[left];
            }
            return yWerte[left] + (x - xWerte[left]) * (yWerte[right] - yWerte[left]) / dx;
        }
    }
}
