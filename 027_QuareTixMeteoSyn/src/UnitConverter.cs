/*
 * Converts values between units of one kind through a single base unit. Each closed generic type
 * keeps its own static BaseUnit and delegate tables, which a derived class's static constructor
 * fills through RegisterConversion. Convert maps a value to the base and then to the target, and
 * skips a step when that side already is the base.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.MeteoSyn
{
    abstract class UnitConverter<TUnitType, TValueType>
    {
        #region Member Variables
        protected static TUnitType BaseUnit;
        private static Dictionary<TUnitType, Delegate> _toBaseConversions;
        private static Dictionary<TUnitType, Delegate> _fromBaseConversions;
        #endregion Member Variables

        #region Constructor
        protected UnitConverter()
        {
        }
        #endregion Constructor

        #region Public Static Methods
        public static void RegisterConversion(TUnitType convertToUnit, Delegate conversionTo, Delegate conversionFrom)
        {
            if (_toBaseConversions == null)
                _toBaseConversions = new Dictionary<TUnitType, Delegate>();

            if (_fromBaseConversions == null)
                _fromBaseConversions = new Dictionary<TUnitType, Delegate>();

            // Dictionary.Add throws on a duplicate key, so each unit can be registered only once
            // per closed type.
            _toBaseConversions.Add(convertToUnit, conversionTo);
            _fromBaseConversions.Add(convertToUnit, conversionFrom);
        }
        #endregion Public Static Methods

        #region Public Methods
        public TValueType Convert(TValueType value, TUnitType from, TUnitType to)
        {
            if (from.Equals(to))
                return value;

            // Example with IrradiationConverter: 2400 Whd_m2 to kWhd_m2 gives 2400 / 24 = 100 in
            // the base, then 100 * 24 / 1000 = 2.4. A unit that is neither the base nor registered
            // throws KeyNotFoundException.
            Object baseValue = from.Equals(BaseUnit) ? (Object)value : _toBaseConversions[from].DynamicInvoke(value);
            Object result = to.Equals(BaseUnit) ? baseValue : _fromBaseConversions[to].DynamicInvoke(baseValue);

            return (TValueType)result;
        }

        public TValueType Convert(TValueType value, TUnitType from, TUnitType to, Int32 month)
        {
            // month is zero-based, so 0 is January, and it must be 0 to 11 or DaysInMonth throws.
            // The fixed year is not a leap year, so February has 28 days.
            Int32 days = DateTime.DaysInMonth(2010, month + 1);

            if (from.Equals(to))
                return value;

            Object baseValue = from.Equals(BaseUnit) ? (Object)value : _toBaseConversions[from].DynamicInvoke(value, days);
            Object result = to.Equals(BaseUnit) ? baseValue : _fromBaseConversions[to].DynamicInvoke(baseValue, days);

            return (TValueType)result;
        }

        public delegate Double ConvertDelegate(Double input);
        public delegate Double ConvertDelegateWithMonth(Double input, Int32 month);
        #endregion Public Methods
    }
}
