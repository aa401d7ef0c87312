using System;
using System.Collections.Generic;

namespace QuareTix.SimulationGeneral.Methods
{
    /// <summary>
    /// Sun position after DIN 5034-2: declination and equation of time per day, elevation and
    /// azimuth per hour. Angles are in radians; the azimuth is counted from north over east, so
    /// south is pi. Times are in hours.
    /// </summary>
    public class SonnenstandsBerechnung
    {
        private const double Grad = Math.PI / 180.0;

        /// <summary>
        /// Declination of the sun [rad] for a day of the year; eot receives the equation of time
        /// in minutes.
        /// </summary>
        public double Deklination(int tagDesJahres, out double eot)
        {
            double j = 360.0 * tagDesJahres / 365.0;
            eot = 0.0066 + 7.3525 * Math.Cos((j + 85.9) * Grad) + 9.9359 * Math.Cos((2 * j + 108.9) * Grad)
                + 0.3387 * Math.Cos((3 * j + 105.2) * Grad);
            double deklinationGrad = 0.3948 - 23.2559 * Math.Cos((j + 9.1) * Grad) - 0.3915 * Math.Cos((2 * j + 5.4) * Grad)
                - 0.1764 * Math.Cos((3 * j + 26.0) * Grad);
            return deklinationGrad * Grad;
        }

        /// <summary>Equation of time in hours from the value in minutes.</summary>
        public double ZGL(double eotMinuten)
        {
            return eotMinuten / 60.0;
        }

        /// <summary>
        /// Hours to add to the local clock time to get the mean local solar time: the time zone
        /// [h, +1 = Berlin] is taken off and the longitude [rad, east positive] added at 4 minutes
        /// per degree.
        /// </summary>
        public double OffSetZeitZone(double zeitZone, double laengenGradRad)
        {
            return -zeitZone + laengenGradRad / Grad / 15.0;
        }

        /// <summary>Elevation of the sun [rad] at mean local time [h].</summary>
        public double Hoehenwinkel(double mittlereOrtszeit, double zgl, double cosBreite, double cosDeklination, double sinBreite, double sinDeklination)
        {
            double stundenWinkel = (12.0 - (mittlereOrtszeit + zgl)) * 15.0 * Grad;
            double sinHoehe = Math.Cos(stundenWinkel) * cosBreite * cosDeklination + sinBreite * sinDeklination;
            return Math.Asin(Math.Max(-1.0, Math.Min(1.0, sinHoehe)));
        }

        /// <summary>Azimuth of the sun [rad, from north over east] at mean local time [h].</summary>
        public double AzimutSonne(double hoehenwinkel, double mittlereOrtszeit, double zgl, double sinBreite, double cosBreite, double sinDeklination)
        {
            double nenner = Math.Cos(hoehenwinkel) * cosBreite;
            double cosAzimut = nenner == 0.0 ? 1.0 : (Math.Sin(hoehenwinkel) * sinBreite - sinDeklination) / nenner;
            double winkel = Math.Acos(Math.Max(-1.0, Math.Min(1.0, cosAzimut)));
            return (mittlereOrtszeit + zgl) <= 12.0 ? Math.PI - winkel : Math.PI + winkel;
        }

        /// <summary>Highest elevation of the sun [rad] on a day, at true solar noon.</summary>
        public double Hoehenwinkel(double breiteRad, int tagDesJahres)
        {
            double eot;
            double deklination = Deklination(tagDesJahres, out eot);
            return Hoehenwinkel(12.0 - ZGL(eot), ZGL(eot), Math.Cos(breiteRad), Math.Cos(deklination), Math.Sin(breiteRad), Math.Sin(deklination));
        }

        /// <summary>
        /// The sun's path over one day as {azimuth, elevation} [rad], every quarter of an hour of
        /// true solar time while the sun is above the horizon.
        /// </summary>
        public List<double[]> HoehenwinkelFuer24h(double breiteRad, int tagDesJahres)
        {
            double eot;
            double deklination = Deklination(tagDesJahres, out eot);
            double zgl = ZGL(eot);
            List<double[]> bahn = new List<double[]>();
            for (int viertel = 0; viertel <= 96; viertel++)
            {
                double ortszeit = viertel / 4.0 - zgl;
                double hoehe = Hoehenwinkel(ortszeit, zgl, Math.Cos(breiteRad), Math.Cos(deklination), Math.Sin(breiteRad), Math.Sin(deklination));
                if (hoehe >= 0.0)
                {
                    bahn.Add(new[] { AzimutSonne(hoehe, ortszeit, zgl, Math.Sin(breiteRad), Math.Cos(breiteRad), Math.Sin(deklination)), hoehe });
                }
            }
            return bahn;
        }
    }
}
