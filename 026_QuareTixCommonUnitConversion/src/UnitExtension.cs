using System;

namespace QuareTix.Common.UnitConversion
{
	/// <summary>
	/// The conversions of <see cref="UnitConvert"/> as extension methods on the value, with the
	/// number of decimal places before the quantity. Quantity-based calls need
	/// UnitConvert.Repository and UnitConvert.CurrentSystem to be set.
	/// </summary>
	public static class UnitExtension
	{
		/// <summary>Value in the given unit to SI.</summary>
		public static double ToSIValue(this double unitValue, Unit unit) {
			return UnitConvert.ToSIvalue(unitValue, unit);
		}

		/// <summary>SI value in the given unit, e.g. 1.05 in Unit.Prozent gives 105.</summary>
		public static double ConvertSIValueToCustomValue(this double SIvalue, Unit unit) {
			return UnitConvert.ToUserValue(SIvalue, unit);
		}

		/// <summary>SI value in the user's unit of the quantity, rounded to the given places.</summary>
		public static double ToUserValue(this double SIvalue, int places, Quantity quantity) {
			return Math.Round(UnitConvert.ToUserValue(SIvalue, quantity), places);
		}

		/// <summary>SI value as text in the user's unit of the quantity, with the given places.</summary>
		public static string ToUserValueWithDecimalPlaces(this double SIvalue, int places, Quantity quantity) {
			return UnitConvert.ToUserValueWithDecimalPlaces(SIvalue, quantity, places);
		}

		/// <summary>SI value with the symbol of the user's unit of the quantity, with the given places.</summary>
		public static string ToUserValueAndUnitWithDecimalPlaces(this double SIvalue, int places, Quantity quantity) {
			return UnitConvert.ToUserValueAndUnitWithDecimalPlaces(SIvalue, quantity, places);
		}

		public static string ToUserValueAndUnitWithDecimalPlaces(this float SIvalue, int places, Quantity quantity) {
			return UnitConvert.ToUserValueAndUnitWithDecimalPlaces(SIvalue, quantity, places);
		}
	}
}
