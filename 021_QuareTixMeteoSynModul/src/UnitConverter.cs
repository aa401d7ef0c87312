/*
 * Generic unit converter base that keeps static conversion tables, one set for each closed generic
 * type. A value is converted from its unit to the base unit and then to the target unit; a step is
 * skipped when that side already is the base unit. Subclasses fill the tables through
 * RegisterConversion, usually in a static constructor.
 */
using System;
using System.Collections.Generic;


namespace QuareTix.MeteoSynModul
{
    public abstract class UnitConverter<TUnitType, TValueType>
    {
        protected static TUnitType BaseUnit;
        /// <summary>
        /// ConversionFrom maps a unit to its to-base function and ConversionTo to its from-base
        /// function, despite the parameter names in RegisterConversion.
        /// </summary>
        private static Dictionary<TUnitType, Delegate> ConversionFrom;
        private static Dictionary<TUnitType, Delegate> ConversionTo;

        public delegate double ConvertDelegate(double input);

        public delegate double ConvertDelegateWithMonth(double input, int month);

        public static void RegisterConversion(TUnitType convertToUnit, Delegate conversionTo, Delegate conversionFrom)
        {
            if (ConversionFrom == null) ConversionFrom = new Dictionary<TUnitType, Delegate>();
            if (ConversionTo == null) ConversionTo = new Dictionary<TUnitType, Delegate>();

            // Dictionary.Add throws if the same unit is registered twice.
            ConversionFrom.Add(convertToUnit, conversionTo);
            ConversionTo.Add(convertToUnit, conversionFrom);
        }

        public TValueType Convert(TValueType value, TUnitType from, TUnitType to)
        {
            if (from.Equals(to)) return value;

            object baseValue = from.Equals(BaseUnit)
                                   ? value
                                   : ConversionFrom[from].DynamicInvoke(value);
            object result = to.Equals(BaseUnit)
                                ? baseValue
                                : ConversionTo[to].DynamicInvoke(baseValue);
            return (TValueType)result;
        }

        public TValueType Convert(TValueType value, TUnitType from, TUnitType to, int month)
        {
            // month is zero-based and 2010 is not a leap year, so month 1 gives 28 days. The day
            // count is computed before the equal-units check, so a month outside 0 to 11 throws
            // even when from equals to.
            int daysInMonth = DateTime.DaysInMonth(2010, month + 1);
            if (from.Equals(to)) return value;

            object baseValue = from.Equals(BaseUnit)
                                   ? value
                                   : ConversionFrom[from].DynamicInvoke(value, daysInMonth);
            object result = to.Equals(BaseUnit)
                                ? baseValue
                                : ConversionTo[to].DynamicInvoke(baseValue, daysInMonth);
            return (TValueType)result;
        }
    }
}
