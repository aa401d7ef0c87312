/*
 * Registers irradiation unit conversions with the generic UnitConverter, all going through Wh/m²
 * as base unit, and supplies display names for the units. The static constructor runs once for the
 * type before its first use and pairs each unit with a to-base and a from-base function.
 * LocationWithMonthlyValues holds twelve monthly slots per quantity together with the units they
 * are in.
 */
using System;
using System.Collections.Generic;
using QuareTix.MeteoSynModul.Properties;

namespace QuareTix.MeteoSynModul
{
    public class IrradiationConverter : UnitConverter<IrradiationUnit,double>
    {
        static IrradiationConverter()
        {
            // The base value is a mean hourly amount, and daily units multiply by 24 hours; e.g.
            // 200 in base gives 4800 Wh/m²d, 4.8 kWh/m²d, 17280 kJ/m²d and 17.28 MJ/m²d.
            UnitConverter<IrradiationUnit, double>.BaseUnit = IrradiationUnit.Wh_m2;
            //http://de.wikipedia.org/wiki/Joule
            //http://de.wikipedia.org/wiki/Wattstunde
            RegisterConversion(IrradiationUnit.MJ_m2, MJ_m2ToBase, BasetoMJ_m2);
            RegisterConversion(IrradiationUnit.Whd_m2,Whd_m2ToBase,BaseToWhd_m2);
            RegisterConversion(IrradiationUnit.kJd_m2,kJd_m2ToBase,BaseTokJd_m2);
            RegisterConversion(IrradiationUnit.kWhd_m2,kWhd_m2ToBase,BaseTokWhd_m2);
            RegisterConversion(IrradiationUnit.W_m2,W_m2ToBase,BaseToW_m2);
        }

        public static Dictionary<IrradiationUnit, string> AvailableUnits()
        {
            // Builds a new dictionary on each call, keyed by unit, with a localized label from the
            // resources.
            var d = new Dictionary<IrradiationUnit, string>();
            d.Add(IrradiationUnit.Wh_m2,Resources.IrradiationUnit_Wh_m2);
            d.Add(IrradiationUnit.Whd_m2,Resources.IrradiationUnit_Whd_m2);
            d.Add(IrradiationUnit.kWhd_m2,Resources.IrradiationUnit_kWh_m2);
            d.Add(IrradiationUnit.kJd_m2,Resources.IrradiationUnit_kJd_m2);
            d.Add(IrradiationUnit.MJ_m2,Resources.IrradiationUnit_MJ_m2);
            d.Add(IrradiationUnit.W_m2,Resources.IrradiationUnit_W_m2);
            return d;
        }

        private static double BaseToW_m2(double input)
        {
            // The hourly amount in Wh/m² equals the mean irradiance in W/m².
            return input;
        }

        private static double BaseToWhd_m2(double input)
        {
            return input*24;
        }

        private static double BaseTokJd_m2(double input)
        {
            // 86.4 is 24 hours times 3.6 kJ per Wh.
            return input*86.4;
        }

        private static double BaseTokWhd_m2(double input)
        {
            return input*24/1000;
        }

        private static double BasetoMJ_m2(double input)
        {
            // One MJ is about 277.78 Wh, so dividing by it gives MJ per hour, and the factor 24
            // makes it per day.
            return input/277.77778*24;
        }

        private static int GetDaysInmonth(int month)
        {
            // month is zero-based, and the fixed non-leap year 2010 gives February 28 days, e.g.
            // month 1 returns 28.
            int daysInMonth = DateTime.DaysInMonth(2010, month + 1);
            return daysInMonth;
        }

        private static double MJ_m2ToBase(double input)
        {
            return input*277.777778/24;
        }

        private static double W_m2ToBase(double input)
        {
            return input;
        }

        private static double Whd_m2ToBase(double input)
        {
            return input/24;
        }

        private static double kJd_m2ToBase(double input)
        {
            return input/86.4;
        }

        private static double kWhd_m2ToBase(double input)
        {
            return input/24*1000;
        }

        public delegate double ConvertDelegateWithMonth(double input,int month);
    }

    [Serializable]
    public class LocationWithMonthlyValues
    {

        public IrradiationUnit IrradiationUnit;

        public TemperatureUnit TemperatureUnit;

        public Location location;

        public LocationWithMonthlyValues()
        {
            location = new Location();
            // Every slot starts at -999, the same value TemperatureConverter returns for
            // DefaultValue999.
            G = new[] {-999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d};
            T = new[] {-999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d};
            F = new[] { -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d };
            H = new[] { -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d, -999d };
            // Units default to daily Wh/m² and Celsius, matching the G and T summaries.
            IrradiationUnit = IrradiationUnit.Whd_m2;
            TemperatureUnit = TemperatureUnit.Celsius;
        }
        /// <summary>
        /// Feuchtigkeit in [g/kg]
        /// </summary>
        public double[] F { get; set; }
        /// <summary>
        /// Einstrahlung in [Wh/m²d]
        /// </summary>
        public double[] G { get; set; }

        /// <summary>
        /// Relative Feuchtigkeit
        /// </summary>
        public double[] H { get; set; }

        /// <summary>
        /// Temperatur in [°C]
        /// </summary>
        public double[] T { get; set; }
    }
}
