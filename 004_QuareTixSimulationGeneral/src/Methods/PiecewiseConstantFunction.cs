/*
 * Stores a step function over integer abscissae and integrates one or two ordinate series over an
 * interval. Callers set the abscissae first and then the ordinates. If the first abscissa is not
 * 0, a point at 0 with ordinate 0 is inserted, and Count grows by one during the ordinate call.
 * Each value holds from its abscissa up to the next one, and the last value extends without end.
 * FindIndex finds the start segment, reusing idxCurrent and IdxLow from the previous call so that
 * rising intervals need little searching.
 */
using System;
using System.Runtime.CompilerServices;

namespace QuareTix.SimulationGeneral.Methods
{
    /// <summary>
    /// This class provides methods for defining and integration piecewise constant functions
    /// </summary>
    public class PiecewiseConstantFunction
    {
        /// <summary>
        /// Start segment of the most recent integral; FindIndex falls back to it when the new start
        /// lies before idxCurrent.
        /// </summary>
        public int IdxLow;
        private string Identifier;
        
        /// <summary>
        /// Number of points; after an inserted zero it is raised by one in SetOrdinate or
        /// SetOrdinates, so it matches X.Length again.
        /// </summary>
        private int Count;
        private int[] X;
        private double[] Y;
        private double[] Y2;
        /// <summary>
        /// Segment reached at the end of the last integral; the next search starts from it.
        /// </summary>
        private int idxCurrent;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public PiecewiseConstantFunction(string Identifier, int Count)
        {
            this.IdxLow = 0;
            idxCurrent = 0;
            if (Count <= 0)
            {
                throw new Exception(Identifier + StringTable.Get(3490));
            }
            this.Count = Count;
            this.Identifier = Identifier;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetAbscissa(int[] X)
        {
            if (X.Length != Count)
            {
                throw new Exception(this.Identifier + StringTable.Get(3512));
            }
            // Abscissae must rise strictly; two equal neighbours are rejected.
            for (int i = 0; i < X.Length - 1; i++)
            {
                if (X[i + 1] <= X[i])
                {
                    throw new Exception(this.Identifier + StringTable.Get(3576));
                }
            }
            // Example: {5, 10} is stored as {0, 5, 10}, so the span from 0 to 5 gets ordinate 0.
            if (X[0] == 0)
            {
                this.X = new int[Count];
                X.CopyTo(this.X, 0);
            }
            else
            {
                this.X = new int[Count + 1];
                this.X[0] = 0;
                X.CopyTo(this.X, 1);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetOrdinate(double[] Y)
        {
            if (Y.Length != Count)
            {
                throw new Exception(this.Identifier + StringTable.Get(3654));
            }
            // Reads X, so SetAbscissa must come first; equal lengths mean no zero point was
            // inserted.
            if (this.X.Length == Count)
            {
                this.Y = new double[Count];
                Y.CopyTo(this.Y, 0);
            }
            else
            {
                // After this increment, a repeated call must pass arrays of the new, larger Count.
                Count++;                
                this.Y = new double[Count];
                this.Y[0] = 0;
                Y.CopyTo(this.Y, 1);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SetOrdinates(double[] Y, double[] Y2)
        {
            if (Y.Length != Count)
            {
                throw new Exception(this.Identifier + StringTable.Get(3720));
            }

            if (Y2.Length != Count)
            {
                throw new Exception(this.Identifier + StringTable.Get(3786));
            }
            // Same handling as SetOrdinate, applied to both series; GetIntegrals needs Y2 set
            // here.
            if (this.X.Length == Count)

            {
                this.Y = new double[Count];
                Y.CopyTo(this.Y, 0);
                this.Y2 = new double[Count];
                Y2.CopyTo(this.Y2, 0);
            }
            else
            {
                Count++;
                this.Y = new double[Count];
                this.Y[0] = 0;
                Y.CopyTo(this.Y, 1);
                this.Y2 = new double[Count];
                this.Y2[0] = 0;
                Y2.CopyTo(this.Y2, 1);
            }
        }

        /// <summary>
        /// Example: with X {0, 10, 20} and Y {1, 2, 3}, the integral from 5 to 25 is 5·1 + 10·2 +
        /// 5·3 = 40.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public double GetIntegral(int X0, int X1)
        {
            this.FindIndex(X0);
            this.IdxLow = this.idxCurrent;
            // The last segment is open-ended, so any X1 beyond it stays in that segment.
            if (this.idxCurrent == this.Count - 1)
            {
                return (X1 - X0) * this.Y[this.idxCurrent];
            }
            else if (this.X[this.idxCurrent + 1] >= X1)
            {
                return (X1 - X0) * this.Y[this.idxCurrent];
            }
            else
            {
                // Part of the start segment from X0 to its end; the loop then adds whole segments
                // and finally the part up to X1.
                double areaOfIntegral = (this.X[this.idxCurrent + 1] - X0) * this.Y[this.idxCurrent];
                while (this.idxCurrent < this.Count - 1)
                {
                    this.idxCurrent++;
                    if (this.idxCurrent == this.Count - 1)
                    {
                        return areaOfIntegral + (X1 - this.X[this.idxCurrent]) * this.Y[this.idxCurrent];
                    }
                    else if (this.X[this.idxCurrent + 1] >= X1)
                    {
                        return areaOfIntegral + (X1 - this.X[this.idxCurrent]) * this.Y[this.idxCurrent];
                    }
                    else
                    {
                        areaOfIntegral += (this.X[this.idxCurrent + 1] - this.X[this.idxCurrent]) * this.Y[this.idxCurrent];
                    }
                }
                throw new Exception(StringTable.Get(3852));
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public void GetIntegrals(int X0, int X1, ref double integral, ref double integral2)
        {
            // Runs the same walk as GetIntegral and fills both integrals at once; Y2 must have
            // been set by SetOrdinates.
            this.FindIndex(X0);
            this.IdxLow = this.idxCurrent;
            if (this.idxCurrent == this.Count - 1 || this.X[this.idxCurrent + 1] >= X1)
            {
                integral = (X1 - X0) * this.Y[this.idxCurrent];
                integral2 = (X1 - X0) * this.Y2[this.idxCurrent];
            }
            else
            {
                integral = (this.X[this.idxCurrent + 1] - X0) * this.Y[this.idxCurrent];
                integral2 = (this.X[this.idxCurrent + 1] - X0) * this.Y2[this.idxCurrent];
                while (this.idxCurrent < this.Count - 1)
                {
                    this.idxCurrent++;
                    if (this.idxCurrent == this.Count - 1 || this.X[this.idxCurrent + 1] >= X1)
                    {
                        integral += (X1 - this.X[this.idxCurrent]) * this.Y[this.idxCurrent];
                        integral2 += (X1 - this.X[this.idxCurrent]) * this.Y2[this.idxCurrent];
                        return;
                    }
                    else
                    {
                        integral += (this.X[this.idxCurrent + 1] - this.X[this.idxCurrent]) * this.Y[this.idxCurrent];
                        integral2 += (this.X[this.idxCurrent + 1] - this.X[this.idxCurrent]) * this.Y2[this.idxCurrent];
                    }
                }
                throw new Exception(StringTable.Get(3966));
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void FindIndex(int X0)
        {
            // If the new start lies before the cached segment, the search resumes from IdxLow when
            // that still fits, or else from the first point.
            if (this.X[this.idxCurrent] > X0)
            {
                if (this.X[this.IdxLow] <= X0)
                {
                    this.idxCurrent = this.IdxLow;
                }
                else
                {
                    this.idxCurrent = 0;
                }
            }
            // Walks forward to the segment whose next abscissa exceeds X0, or to the last segment;
            // an X0 below 0 lands in segment 0.
            while (this.idxCurrent < this.Count)
            {
                if (this.idxCurrent == this.Count - 1) return;
                if (this.X[this.idxCurrent + 1] > X0) return;
                this.idxCurrent++;
            }
            throw new Exception(StringTable.Get(4074));
        }
    }
}
