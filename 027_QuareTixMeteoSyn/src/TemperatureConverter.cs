/*
 * Converts temperatures between Celsius, Fahrenheit and the DefaultValue999 marker, with Celsius
 * as the base. The static constructor registers the conversion functions with UnitConverter, and
 * AvailableUnits gives localized labels for all three units.
 */
using System;
using System.Collections.Generic;
using QuareTix.MeteoSyn.Properties;

namespace QuareTix.MeteoSyn
{
    class TemperatureConverter : UnitConverter<TemperatureUnit, Double>
    {
        #region Static Constructor
        static TemperatureConverter()
        {
            BaseUnit = TemperatureUnit.Celsius;
            // Fahrenheit values pass through the Celsius base, so Convert(212, Fahrenheit,
            // Celsius) gives (212 - 32) * 5 / 9 = 100.
            RegisterConversion(TemperatureUnit.Fahrenheit, new ConvertDelegate(ConvertFromFahrenheitToCelsius), new ConvertDelegate(CtoF));
            RegisterConversion(TemperatureUnit.DefaultValue999, new ConvertDelegate(ConvertFromDefault999ToCelsius), new ConvertDelegate(ConvertFromCelsiusToDefault999));
        }
        #endregion Static Constructor
       
        #region Public Static Methods
        #region AvailableUnits
        public static Dictionary<TemperatureUnit, String> AvailableUnits()
        {
			return new Dictionary<TemperatureUnit, String>{
				{TemperatureUnit.DefaultValue999, Properties.Resources.TemperatureConverter_AvailableUnits_Keine_Eingabe },
				{ TemperatureUnit.Celsius, Properties.Resources.TemperatureConverter_AvailableUnits_Grad_Celsius },
				{ TemperatureUnit.Fahrenheit, Properties.Resources.TemperatureConverter_AvailableUnits_Grad_Fahrenheit }
			};
        }
        #endregion AvailableUnits

        #region Conversion Methods
        /// <summary>
        /// Public, unlike the other conversion methods, so callers can use it directly: 100 gives
        /// 100 * 9 / 5 + 32 = 212.
        /// </summary>
        public static Double CtoF(Double input)
        {
            return input * 9.0D / 5.0D + 32.0D;
        }

        private static Double ConvertFromFahrenheitToCelsius(Double input)
        {
            return (input - 32.0D) * 5.0D / 9.0D;
        }

        /// <summary>
        /// Any input maps to -999 in both directions, so converting to or from DefaultValue999
        /// always gives -999.
        /// </summary>
        private static Double ConvertFromCelsiusToDefault999(Double input)
        {
            return -999D;
        }

        private static Double ConvertFromDefault999ToCelsius(Double input)
        {
            return -999D;
        }
        #endregion Conversion Methods
        #endregion Public Static Methods
    }
}
