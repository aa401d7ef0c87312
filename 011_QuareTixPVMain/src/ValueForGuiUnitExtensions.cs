namespace QuareTix.PV.Main
{
    using QuareTix.Common.UnitConversion;

    /// <summary>
    /// Conversions of ValueForGui between the stored unit, SI and the user's unit of the current
    /// unit system (through 026's UnitConvert).
    /// </summary>
    public static class ValueForGuiUnitExtensions
    {
        /// <summary>SI value to the user's unit of the quantity.</summary>
        public static double ToUserValue(this double siValue, Quantity quantity)
        {
            return UnitConvert.ToUserValue(siValue, quantity);
        }

        /// <summary>Value in the user's unit of the quantity to SI.</summary>
        public static double ToSIValueForQuantity(this double userValue, Quantity quantity)
        {
            return UnitConvert.ToSIvalue(userValue, UnitConvert.Repository.GetStandardUnit(UnitConvert.CurrentSystem.ID, quantity.ID));
        }

        /// <summary>Value in the given unit to SI.</summary>
        public static double ToSIValue(this double unitValue, Unit unit)
        {
            return UnitConvert.ToSIvalue(unitValue, unit);
        }

        /// <summary>Value in the given unit to the user's unit of the quantity.</summary>
        public static double ToUserValueFromUnitValue(this double unitValue, Unit unit, Quantity quantity)
        {
            return unitValue.ToSIValue(unit).ToUserValue(quantity);
        }

        /// <summary>Value in the user's unit of the quantity to the given unit.</summary>
        public static double ToUnitValueFromUserValue(this double userValue, Unit unit, Quantity quantity)
        {
            return UnitConvert.ToUserValue(userValue.ToSIValueForQuantity(quantity), unit);
        }
    }
}
