/*
 * Copies longitude, latitude and name from a weather-data header and computes an elevation angle
 * at construction. The angle is calculated for the latitude on the day of the lowest sun: 21
 * December north of the equator and 21 June south of it. It is computed once from the latitude in
 * radians and stored in user units, so later changes to Breitengrad leave Hoehenwinkel as it was.
 * The day-of-year properties use the non-leap year 2001.
 */
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.Units;
using System;

namespace QuareTix.PV.Main.Meteo
{
    public class GeometricDataFromMeteo
    {
        private string _name;
        private double _breitengrad;
        private double _hoehenwinkel;
        private double _laengengrad;

        /// <summary>
        /// Initializes a new instance of the <see cref="GeometricDataFromMeteo"/> class.
        /// </summary>
        /// <param name="wbv">The WBV.</param>
        public GeometricDataFromMeteo(WbvHeader wbv)
        {
            // Breitengrad must be set before the calculation below, because BreitengradInRad and
            // TagNiedrigerHoehenwinkel both read it.
            Laengengrad = wbv.Lon;
            Breitengrad = wbv.Lat;
			Name = wbv.Name;
            
            var calc = new HoehenwinkelCalculation();
            var helligkeit = calc.CalculateFromMeteo(BreitengradInRad, TagNiedrigerHoehenwinkel);

            Hoehenwinkel = helligkeit.ToUserValue(Quantity.Winkel);
        }

        #region Properties

        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        public double Breitengrad
        {
            get { return _breitengrad; }
            set {_breitengrad = value; }
        }

        public double BreitengradInRad
        {
            get { return Breitengrad.ToSIValue(Unit.Grad); }
        }

        public DateTime DatumHoehenwinkel
        {
            get
            {
                // The same date as TagNiedrigerHoehenwinkel, returned as a full date at noon.
                int monat = IsNordHalbkugel ? 12 : 6;
                return new DateTime(2001, monat, 21, 12, 0, 0);
            }
        }

        public int TagNiedrigerHoehenwinkel
        {
            get
            {
                // Gives day 355 (21 December 2001) in the north and day 172 (21 June) in the
                // south.
                int monat = IsNordHalbkugel ? 12 : 6;
                const int tag = 21;
                const int stunde = 12;
                const int minute = 0;
                const int sekunde = 0;

                var tagnh = new DateTime(2001, monat, tag, stunde, minute, sekunde);
                return tagnh.DayOfYear;
            }
        }

        public int TagHoechsterHoehenwinkel
        {
            get
            {
                const int tagHh = 21;
                const int stunde = 12;
                const int minute = 0;
                const int sekunde = 0;
                // The reverse of TagNiedrigerHoehenwinkel: day 172 in the north and day 355 in the
                // south.
                var monat = IsNordHalbkugel ? 6 : 12;
                var dateHh = new DateTime(2001, monat, tagHh, stunde, minute, sekunde);
                return dateHh.DayOfYear;
            }
        }

        public int TagMittlererHoehenwinkel
        {
            get
            {
                // 21 March 2001 is day 80 in both hemispheres.
                const int monat = 3;
                const int tag = 21;
                const int stunde = 12;
                const int minute = 0;
                const int sekunde = 0;
                var dateMh = new DateTime(2001, monat, tag, stunde, minute, sekunde);
                return dateMh.DayOfYear;
            }
        }

        public double Hoehenwinkel
        {
            get { return _hoehenwinkel; }
            set { _hoehenwinkel = value; }
        }
        
        public bool IsNordHalbkugel
        {
            // A latitude of 0 counts as northern.
            get { return Breitengrad >= 0; }
        }

        public double Laengengrad
        {
            get { return _laengengrad; }
            set {_laengengrad = value; }
        }
        
        public double LaengengradInRad
        {
            get { return Laengengrad.ToSIValue(Unit.Grad); }
        }
        #endregion
    }
}
