/*
 * Builds a natural cubic spline through a set of points. The constructor copies the points, sorts
 * them by x and solves once for the second derivatives m at each point, with m fixed at zero at
 * both ends. GetY then evaluates the cubic piece between the two neighbouring points using these
 * m. Outside the range of points, GetY returns the end value instead of extending the curve.
 */
using System;

namespace QuareTix.Simulation.MathHelpers
{
    /// <summary>
    /// Natural cubic spline through given points (efficiency and capacity curves). The points are
    /// kept sorted by ascending x; outside them the end values hold.
    /// </summary>
    public class Spline
    {
        public double[] xWerte;
        public double[] yWerte;
        private readonly double[] m;

        public Spline(double[] x, double[] y)
        {
            if (x == null || y == null || x.Length != y.Length || x.Length == 0)
            {
                throw new ArgumentException("A spline needs as many y values as x values, at least one.");
            }
            xWerte = (double[])x.Clone();
            yWerte = (double[])y.Clone();
            Array.Sort(xWerte, yWerte);
            int n = xWerte.Length;
            m = new double[n];
            // With one or two points every m stays zero, so two points give a straight line and
            // one point gives a constant.
            if (n < 3)
            {
                return;
            }
            // Second derivatives of the natural spline (zero at both ends), tridiagonal solve.
            double[] c = new double[n];
            double[] d = new double[n];
            // Forward sweep of the tridiagonal solve. c[0] and d[0] stay 0, which builds in m[0] =
            // 0.
            for (int i = 1; i < n - 1; i++)
            {
                double h0 = xWerte[i] - xWerte[i - 1];
                double h1 = xWerte[i + 1] - xWerte[i];
                double rhs = 6.0 * ((yWerte[i + 1] - yWerte[i]) / h1 - (yWerte[i] - yWerte[i - 1]) / h0);
                double diag = 2.0 * (h0 + h1) - h0 * c[i - 1];
                c[i] = h1 / diag;
                d[i] = (rhs - h0 * d[i - 1]) / diag;
            }
            // Back substitution. m[n-1] is never written and stays 0, the natural end condition.
            for (int i = n - 2; i > 0; i--)
            {
                m[i] = d[i] - c[i] * m[i + 1];
            }
        }

        public double GetY(double x)
        {
            int n = xWerte.Length;
            if (x <= xWerte[0])
            {
                return yWerte[0];
            }
            if (x >= xWerte[n - 1])
            {
                return yWerte[n - 1];
            }
            int i = Array.BinarySearch(xWerte, x);
            if (i >= 0)
            {
                return yWerte[i];
            }
            // right is the first point with a larger x. Because x lies strictly inside the range,
            // right is between 1 and n-1.
            int right = ~i;
            int left = right - 1;
            double h = xWerte[right] - xWerte[left];
            double a = (xWerte[right] - x) / h;
            double b = (x - xWerte[left]) / h;
            // For the points (0,0), (1,1), (2,0) the solve gives m[1] = -3. At x = 0.5, a = b =
            // 0.5, the linear part is 0.5 and the cubic part adds (-0.375·-3)/6 = 0.1875, so the
            // result is 0.6875.
            return a * yWerte[left] + b * yWerte[right]
                + ((a * a * a - a) * m[left] + (b * b * b - b) * m[right]) * h * h / 6.0;
        }
    }
}
