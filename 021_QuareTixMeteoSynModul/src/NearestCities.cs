/*
 * Finds the locations closest to a target. GetNearest sorts the given list in place by distance to
 * the target and returns the first maxCount entries, 10 by default, as a new list.
 * DistanceComparer.Proximity computes the distance with the iterative Vincenty inverse method on
 * the WGS84 ellipsoid and returns metres.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul
{
    public class NearestCities
    {
        public List<Location> GetNearest(List<Location> all, Location target)
        {
            return GetNearest(all, target, 10);
        }

        public List<Location> GetNearest(List<Location> all, Location target, int maxCount)
        {
            // Sorting reorders the caller's own list.
            var comparer = new DistanceComparer(target);
            all.Sort(comparer.Compare);

            int count = all.Count;
            // A list shorter than maxCount is returned whole. A negative maxCount makes GetRange
            // throw ArgumentOutOfRangeException.
            if (all.Count > maxCount)
                count = maxCount;

            return all.GetRange(0, count);
        }

        public class DistanceComparer : IComparer<Location>
        {
            private readonly Location _target;

            public DistanceComparer(Location target)
            {
                _target = target;
            }

            public int Compare(Location x, Location y)
            {
                // Converts the distance difference in metres to int with round-half-to-even. A
                // difference of -0.5 m gives 0, so points within about half a metre compare equal.
                // A NaN distance makes Convert.ToInt32 throw OverflowException.
                return Convert.ToInt32(Proximity(x, _target) - Proximity(y, _target));
            }

            public double Proximity(Location point1, Location point2)
            {
                double longitude = point1.Lon;
                double longitude1 = point2.Lon;
                double latitude = point1.Lat;
                double latitude1 = point2.Lat;
                double equatorialRadius = 6378137;
                double polarRadius = 6356752.314245;
                // The WGS84 semi-axes in metres give a flattening of about 1/298.257.
                double flattening = (equatorialRadius - polarRadius) / equatorialRadius;
                double longitudeDiff = DegreeToRadian(longitude1 - longitude);
                // Reduced latitudes place both points on the auxiliary sphere used by the
                // iteration.
                double reducedLat1 = Math.Atan((1 - flattening)*Math.Tan(DegreeToRadian(latitude)));
                double reducedLat2 = Math.Atan((1 - flattening)*Math.Tan(DegreeToRadian(latitude1)));
                double sinU1 = Math.Sin(reducedLat1);
                double cosU1 = Math.Cos(reducedLat1);
                double sinU2 = Math.Sin(reducedLat2);
                double cosU2 = Math.Cos(reducedLat2);
                double lambda = longitudeDiff;
                double lambdaPrev;
                double sinSigma;
                double cosSigma;
                double sigma;
                double cosSqAlpha;
                double cos2SigmaM;

                // lambda is refined until it changes by at most 1e-12 radians, with up to 100
                // rounds.
                int iterationLimit = 100;
                do
                {
                    double sinLambda = Math.Sin(lambda);
                    double cosLambda = Math.Cos(lambda);
                    sinSigma = Math.Sqrt(cosU2*sinLambda*(cosU2*sinLambda) + (cosU1*sinU2 - sinU1*cosU2*cosLambda)*(cosU1*sinU2 - sinU1*cosU2*cosLambda));
                    // sinSigma is 0 when the points coincide, and Proximity then returns 0.
                    if (sinSigma == 0)
                    {
                        return 0;
                    }
                    cosSigma = sinU1*sinU2 + cosU1*cosU2*cosLambda;
                    sigma = Math.Atan2(sinSigma, cosSigma);
                    double sinAlpha = cosU1*cosU2*sinLambda/sinSigma;
                    cosSqAlpha = 1 - sinAlpha*sinAlpha;
                    cos2SigmaM = cosSigma - 2*sinU1*sinU2/cosSqAlpha;
                    // cosSqAlpha is 0 for a line along the equator, which makes the division NaN;
                    // the term is then taken as 0.
                    if (double.IsNaN(cos2SigmaM))
                    {
                        cos2SigmaM = 0;
                    }
                    double c = flattening/16*cosSqAlpha*(4 + flattening*(4 - 3*cosSqAlpha));
                    lambdaPrev = lambda;
                    lambda = longitudeDiff + (1 - c)*flattening*sinAlpha*(sigma + c*sinSigma*(cos2SigmaM + c*cosSigma*(-1 + 2*cos2SigmaM*cos2SigmaM)));
                    // The negated test also stops the loop if lambda has become NaN.
                    if (!(Math.Abs(lambda - lambdaPrev) > 1e-12))
                    {
                        break;
                    }
                    iterationLimit--;
                } while (iterationLimit > 0);

                // If the iteration has not converged after 100 rounds, as can happen for nearly
                // antipodal points, the result is NaN.
                if (iterationLimit == 0)
                {
                    return double.NaN;
                }
                // The series terms A and B give the distance as polarRadius · A · (sigma −
                // deltaSigma).
                double uSq = cosSqAlpha*(equatorialRadius*equatorialRadius - polarRadius*polarRadius)/(polarRadius*polarRadius);
                double coefA = 1 + uSq/16384*(4096 + uSq*(-768 + uSq*(320 - 175*uSq)));
                double coefB = uSq/1024*(256 + uSq*(-128 + uSq*(74 - 47*uSq)));
                double deltaSigma = coefB*sinSigma*(cos2SigmaM + coefB/4*(cosSigma*(-1 + 2*cos2SigmaM*cos2SigmaM) - coefB/6*cos2SigmaM*(-3 + 4*sinSigma*sinSigma)*(-3 + 4*cos2SigmaM*cos2SigmaM)));
                double distance = polarRadius*coefA*(sigma - deltaSigma);
                return distance;
            }

            private double DegreeToRadian(double angle)
            {
                return Math.PI*angle/180.0;
            }

            private double RadianToDegree(double angle)
            {
                return angle*180.0/Math.PI;
            }
        }
    }
}
