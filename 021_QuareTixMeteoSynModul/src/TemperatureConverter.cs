/*
 * Registers Fahrenheit and a fixed -999 placeholder unit against Celsius as base unit with the
 * generic UnitConverter, and lists the units with display labels.
 */
using System.Collections.Generic;
using QuareTix.MeteoSynModul.Properties;

namespace QuareTix.MeteoSynModul
{
    public class TemperatureConverter : UnitConverter<TemperatureUnit, double>
    {
        static TemperatureConverter()
        {
            //http://de.wikipedia.org/wiki/Celsius-Skala
            //http://de.wikipedia.org/wiki/Celsius-Skala
            BaseUnit = TemperatureUnit.Celsius;
            RegisterConversion(TemperatureUnit.Fahrenheit, FtoC, CtoF);
            // DefaultValue999 maps every input to -999 in both directions, so no real value passes
            // into or out of it.
            RegisterConversion(TemperatureUnit.DefaultValue999, DefaultToC, CToDefault);
        }

        public static Dictionary<TemperatureUnit, string> AvailableUnits()
        {
            var d = new Dictionary<TemperatureUnit, string>();
            d.Add(TemperatureUnit.DefaultValue999, Resources.TemperatureConverter_AvailableUnits_Keine_Eingabe);
            d.Add(TemperatureUnit.Celsius, "°C" );
            d.Add(TemperatureUnit.Fahrenheit,"°F" );
            return d;
        }

        public static double CtoF(double input)
        {
            // E.g. 20 °C gives 20 * 9 / 5 + 32 = 68 °F, and FtoC turns 68 back into 20.
            return input * 9 / 5 + 32;
        }

        private static double CToDefault(double input)
        {
            return -999;
        }

        private static double DefaultToC(double input)
        {
            return -999;
        }

         private static double FtoC(double input)
        {
            return (input-32)*5/9;
        }
    }
}
