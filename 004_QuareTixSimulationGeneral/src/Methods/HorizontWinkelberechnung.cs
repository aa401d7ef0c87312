/*
 * Builds a 360-sample horizon profile at one-degree spacing from sparse integer points (azimuth
 * degree → horizon elevation degree) by linear interpolation, returning keys and values in
 * radians. Missing entries at 0 and 360 are added by wrapping around the circle, and they are
 * added to the caller's list itself. An empty input makes First() throw.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.SimulationGeneral.Methods
{
    public class HorizontWinkelberechnung
    {
        private const double Grad2_Rad = 0.017453292519943295;

        private double Grad2Rad(int grad)
        {
            return grad * Grad2_Rad;
        }

        private double Grad2Rad(double grad)
        {
            return grad * Grad2_Rad;
        }

        public SortedList<double, double> Get360GradHorizont(SortedList<int, int> horizontpunkte)
        {
            //Alles in Rad
            SortedList<double, double> horizont_360 = new SortedList<double, double>();
            //nach links extrapolieren
            if (!horizontpunkte.ContainsKey(0))
            {
                KeyValuePair<int, int> anf = horizontpunkte.First();
                KeyValuePair<int, int> end = horizontpunkte.Last();
                // This is the gap from the last point to the first across 360. For points (30,10)
                // and (300,20): x = 90, m = -10/90, a = 20 - 6.67 ≈ 13.3, so (0,13) is added.
                int x = anf.Key + 360 - end.Key;
                double m = ((double)anf.Value - end.Value) / x;
                double a = end.Value + m * (360 - end.Key);
                horizontpunkte.Add(0, (int)Math.Round(a));
            }
            //nach rechts extrapolieren
            if (!horizontpunkte.ContainsKey(360))
            {
                // Key 360 copies the value at 0 so the last segment closes the circle; with both
                // ends present, the two lookups below always find a point.
                horizontpunkte.Add(360, horizontpunkte.First(w => w.Key == 0).Value);
            }
            KeyValuePair<int, int> anfang; KeyValuePair<int, int> ende; double y_Neigungswinkel;
            for (int grad = 0; grad < 360; grad++)
            {
                anfang = horizontpunkte.Last(w => w.Key <= grad);
                ende = horizontpunkte.First(w => w.Key > grad);
                // Elevations outside 0 to 90 degrees in either bracketing point abort with an
                // exception.
                if (anfang.Value < 0 || ende.Value < 0) throw new Exception("Horizonttag yAnf <0");
                if (anfang.Value > 90 || ende.Value > 90) throw new Exception("Horizonttag yAnf >90");
                                                                   //m                     //x
                y_Neigungswinkel = anfang.Value + ((double)ende.Value - anfang.Value) / (ende.Key - anfang.Key) * (grad - anfang.Key);
                horizont_360.Add(Grad2Rad(grad), Grad2Rad(y_Neigungswinkel));
            }
            return horizont_360;
        }

    }
}
