using System;
using System.Text.RegularExpressions;
using QuareTix.Common.UnitConversion.Internal;
using System.Globalization;
using System.Runtime.CompilerServices;

namespace QuareTix.Common.UnitConversion
{
	/// <summary>
	/// Provides static methods for conversion between Si and User-Units.
	/// </summary>
	public static class UnitConvert
	{
		/// <summary>
		/// These settings are static and shared by every caller in the process; changing one
		/// affects all later conversions.
		/// </summary>
		private static IUnitConverterRepository repository;
		private static UnitSystem currentSystem;
		private static bool withGroupSeparator;
		private static bool withAutomaticUnit;

		/// <summary>
		/// Gets/sets the unit converter repository.
		/// </summary>
		public static IUnitConverterRepository Repository {
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return repository; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { repository = value; }
		}

		/// <summary>
		/// Gets/sets the UnitSystem selected by user.
		/// </summary>
		public static UnitSystem CurrentSystem {
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return currentSystem; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { currentSystem = value; }
		}

		/// <summary>
		/// Gets/sets whether the group separater is used in values converted to strings by the ToUserValue...Places methods.
		/// </summary>
		public static bool WithGroupSeparator {
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return withGroupSeparator; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { withGroupSeparator = value; }
		}

		/// <summary>
		/// This property is not implemented yet, setting it to true will cause a NotImplementedException to be thrown.
		/// </summary>
		public static bool WithAutomaticUnit {
			[MethodImpl(MethodImplOptions.NoInlining)]
			get { return withAutomaticUnit; }
			[MethodImpl(MethodImplOptions.NoInlining)]
			set { withAutomaticUnit = value; }
		}

		//# explicit static constructor to tell C# compiler
		//# not to mark type as beforefieldinit
		[MethodImpl(MethodImplOptions.NoInlining)]
		static UnitConvert() {
			// Defaults: grouping on, automatic unit off, no unit system selected.
			WithGroupSeparator			= true;
			WithAutomaticUnit = false;
			// With no system selected, every quantity-based overload needs CurrentSystem to be set
			// by the caller first.
			CurrentSystem				= null;
		}


		#region General

		/// <summary>
		/// This method converts a value from a user-defined unit into 
		/// SI value.
		/// </summary>
		/// <param name="userValue">This value is expressed in the user-specified unit.</param>
		/// <param name="userUnit">The source unit within the value will be converted.</param>
		/// <returns>This value is expressed in the SI unit.</returns>
		/// <example>This samples shows a basic conversion from Fahrenheit into Celsius.
		/// <code>
		/// double siValue = UnitConvert.ToSIvalue(90, SampleUnits.Fahrenheit);
		/// Console.WriteLine(siValue); // shows 32,2222222222222
		/// </code>
		/// </example>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToSIvalue(double userValue, Unit userUnit) {
			// Linear mapping into SI: si = user * Factor + Offset. With Factor 2 and Offset 3, a
			// user value of 5 becomes 13.
			return userValue * userUnit.Factor + userUnit.Offset;
		}

		/// <summary>
		/// This method converts a value from a user-defined unit into 
		/// a SI value. The method takes the user value as a string.
		/// </summary>
		/// <param name="userValue">This value is expressed in the user-specified unit.</param>
		/// <param name="userUnit">The unit of the userValue.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the string.</param>
		/// <returns>This value is expressed in the SI unit.</returns>
		/// /// <exception cref="System.ArgumentException">Ocurrs if the string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToSIvalue(string userValue, Unit userUnit, IFormatProvider provider = null) {
			// A null provider means the current culture; the same provider is then used for
			// parsing and, in the formatting overloads, for output.
			if(provider == null) provider = CultureInfo.CurrentCulture;
			double x;
			// NumberStyles.Any also accepts currency symbols, group separators, exponents and
			// parentheses, so such text parses without error.
			bool r = Double.TryParse(userValue, NumberStyles.Any, provider, out x);
			if(r == false) { throw new ArgumentException(string.Format(StringLiterals.Get(17414), userValue)); }
			return ToSIvalue(x, userUnit);
		}

		/// <summary>
		/// This method converts a value from a user-defined unit into 
		/// SI value.
		/// </summary>
		/// <param name="userValue">This value is expressed in the user-specified unit.</param>
		/// <param name="userUnit">The unit symbol of the source unit.</param>
		/// <returns>This value is expressed in the SI unit.</returns>
		/// <example>This sample shows a basic conversion from Fahrenheit into Celsius.
		/// <code>
		/// double siValue = UnitConvert.ToSIvalue(90, SampleUnits.Fahrenheit);
		/// Console.WriteLine(siValue); // shows 32,2222222222222
		/// </code>
		/// </example>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToSIvalue(double userValue, string userUnit) {
			// Repository must be set before any overload that looks up a unit, system or quantity,
			// or this call fails on a null reference.
			Unit x = Repository.GetUnit(userUnit);
			// An unknown symbol is reported as an exception, never as a default unit.
			if(x == null) { throw new ArgumentOutOfRangeException(string.Format(StringLiterals.Get(17496), userUnit)); }
			return ToSIvalue(userValue, x);
		}

		/// <summary>
		/// This method converts a value from a user-defined unit into 
		/// a SI value. The method takes the user value as a string.
		/// </summary>
		/// <param name="userValue">This value is expressed in the user-specified unit.</param>
		/// <param name="userUnit">The unit symbol of the source unit.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the string.</param>
		/// <returns>This value is expressed in the SI unit.</returns>
		/// /// <exception cref="System.ArgumentException">Ocurrs if the string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToSIvalue(string userValue, string userUnit, IFormatProvider provider = null) {
			Unit x = Repository.GetUnit(userUnit);
			if(x == null) { throw new ArgumentOutOfRangeException(string.Format(StringLiterals.Get(17536), userUnit)); }
			return ToSIvalue(userValue, x, provider);
		}

		/// <summary>
		/// This method converts a SI value into a user-specified unit. 
		/// </summary>
		/// <param name="SIvalue">A value in the unit of the quantity to which unit belongs.</param>
		/// <param name="userUnit">Unit within the value will be converted.</param>
		/// <returns>
		/// This value is expressed in the user-specified unit.
		/// </returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToUserValue(double SIvalue, Unit userUnit) {
			// Inverse of ToSIvalue: (13 - 3) / 2 gives back 5. A Factor of zero yields infinity or
			// NaN rather than an exception, since this is double division.
			return (SIvalue - userUnit.Offset) / userUnit.Factor;
		}

		/// <summary>
		/// This method converts a SI value into a user-defined unit. 
		/// The method takes the input value and returns the user value as a string.
		/// </summary>
		/// <param name="SIvalue">
		/// A value in the unit of the quantity to which unit belongs as a string.
		/// </param>
		/// <param name="userUnit">Unit within the value will be converted.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>This value is expressed in the user-specified unit.</returns>
		/// /// <exception cref="System.ArgumentException">Ocurrs if the string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToUserValue(string SIvalue, Unit userUnit, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			double x;
			bool r = Double.TryParse(SIvalue, NumberStyles.Any, provider, out x);
			if(r == false) { throw new ArgumentException(string.Format(StringLiterals.Get(17576), SIvalue)); }
			return ToUserValue(x, userUnit);
		}

		/// <summary>
		/// Converts the provided value according to the current unit system and quantity.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <returns>The value converted to the user unit.</returns>
		/// <remarks>
		/// If you want to use this method, you have to select a unit system. This is done by setting the CurrentSystem property.
		/// </remarks>
		/// <exception cref="System.NotImplementedException">Getting thrown if the WithAutomaticUnit flag is set.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToUserValue(double SIvalue, Quantity quantity) {
			// The flag is checked first, so with WithAutomaticUnit set nothing is looked up or
			// converted.
			if(WithAutomaticUnit) { throw new NotImplementedException(StringLiterals.Get(17680)); }
			// CurrentSystem is null after the static constructor, so it must be set before any
			// quantity-based overload is used.
			return ToUserValue(SIvalue, Repository.GetStandardUnit(CurrentSystem.ID, quantity.ID));
		}

		/// <summary>
		/// Converts the provided value according to the current unit system and quantity.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value converted to the user unit.</returns>
		/// <remarks>
		/// If you want to use this method, you have to select a unit system. This is done by setting the CurrentSystem property.
		/// </remarks>
		/// <exception cref="System.NotImplementedException">Getting thrown if the WithAutomaticUnit flag is set.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static double ToUserValue(string SIvalue, Quantity quantity, IFormatProvider provider = null) {
			if(WithAutomaticUnit) { throw new NotImplementedException(StringLiterals.Get(17786)); }
			return ToUserValue(SIvalue, Repository.GetStandardUnit(CurrentSystem.ID, quantity.ID), provider);
		}


		#region with decimalplaces type

		/// <summary>
		/// Converts the provided value according to the given unit.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="userUnit">Unit to which the value should be converted.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithDecimalPlaces(double SIvalue, Unit userUnit, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			// The format string is built from the places count, so the number of decimals is fixed
			// whatever the magnitude.
			string x = ToUserValue(SIvalue, userUnit).ToString(string.Format(StringLiterals.Get(17892), places), provider);

			// Grouping is applied after formatting, on the finished string, using the same
			// provider's separators.
			return WithGroupSeparator ? Group(x, provider) : x;
		}

		/// <summary>
		/// Converts the provided value according to the given unit.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="userUnit">Unit to which the value should be converted.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		/// <exception cref="System.ArgumentException">Ocurrs if the provided string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithDecimalPlaces(string SIvalue, Unit userUnit, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			double x;
			bool r = Double.TryParse(SIvalue, NumberStyles.Any, provider, out x);
			if(r == false) { throw new ArgumentException(string.Format(StringLiterals.Get(17904), SIvalue)); }
			return ToUserValueWithDecimalPlaces(x, userUnit, places, provider);
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithDecimalPlaces(double SIvalue, Quantity quantity, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			string x = ToUserValue(SIvalue, quantity).ToString(string.Format(StringLiterals.Get(18008), places), provider);

			return WithGroupSeparator ? Group(x, provider) : x;
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		/// <exception cref="System.ArgumentException">Ocurrs if the provided string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithDecimalPlaces(string SIvalue, Quantity quantity, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			double x;
			bool r = Double.TryParse(SIvalue, NumberStyles.Any, provider, out x);
			if(r == false) { throw new ArgumentException(string.Format(StringLiterals.Get(18020), SIvalue)); }
			return ToUserValueWithDecimalPlaces(x, quantity, places, provider);
		}

		#endregion

		#region with significantplaces type

		/// <summary>
		/// Converts the provided value according to the given unit.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="userUnit">Unit to which the value should be converted.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithSignificantPlaces(double SIvalue, Unit userUnit, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			// Here places means significant digits, not decimals after the point.
			string x = FormatNumberSpecial(ToUserValue(SIvalue, userUnit), places, provider);

			return WithGroupSeparator ? Group(x, provider) : x;
		}

		/// <summary>
		/// Converts the provided value according to the given unit.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="userUnit">Unit to which the value should be converted.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		/// <exception cref="System.ArgumentException">Ocurrs if the provided string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithSignificantPlaces(string SIvalue, Unit userUnit, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			double x;
			bool r = Double.TryParse(SIvalue, NumberStyles.Any, provider, out x);
			if(r == false) { throw new ArgumentException(string.Format(StringLiterals.Get(18124), SIvalue)); }
			return ToUserValueWithSignificantPlaces(x, userUnit, places, provider);
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithSignificantPlaces(double SIvalue, Quantity quantity, int places, IFormatProvider provider = null) {
			if(provider == null) provider = CultureInfo.CurrentCulture;
			string x = FormatNumberSpecial(ToUserValue(SIvalue, quantity), places, provider);

			return WithGroupSeparator ? Group(x, provider) : x;
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="places">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The value as a string converted to the user unit.</returns>
		/// <exception cref="System.ArgumentException">Ocurrs if the provided string could not be converted to a double.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueWithSignificantPlaces(string SIvalue, Quantity quantity, int places, IFormatProvider provider = null) {

			if (provider == null) provider = CultureInfo.CurrentCulture;
			double x;
			bool r = Double.TryParse(SIvalue, NumberStyles.Any, provider, out x);
			if (r == false) { throw new ArgumentException(string.Format(StringLiterals.Get(18228), SIvalue)); }
			return ToUserValueWithSignificantPlaces(x, quantity, places, provider);
		}

		#endregion
		#endregion

		#region AutomaticUnit

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="stellen">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <param name="userValue">The converted value as a string.</param>
		/// <param name="userUnit">The symbol of the unit to which the value was converted to.</param>
		/// <exception cref="System.NotImplementedException">Getting thrown if the AutomaticUnit flag is set.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static void ToUserValueAndUnitWithDecimalPlaces(double SIvalue, Quantity quantity, int stellen, out string userValue, out string userUnit, IFormatProvider provider = null) {
			if(WithAutomaticUnit) { throw new NotImplementedException(StringLiterals.Get(18332)); }
			if(provider == null) provider = CultureInfo.CurrentCulture;

			// The value is formatted before grouping; grouping works on the text and would be
			// undone by formatting again.
			userValue			= ToUserValue(SIvalue, quantity).ToString(string.Format(StringLiterals.Get(18438), stellen), provider);
			// The symbol comes from the same standard unit of CurrentSystem and quantity that the
			// conversion used.
			userUnit			= Repository.GetStandardUnit(CurrentSystem.ID, quantity.ID).Symbol;
			userValue			= WithGroupSeparator ? Group(userValue, provider) : userValue;
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="stellen">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <param name="userValue">The converted value as a string.</param>
		/// <param name="userUnit">The symbol of the unit to which the value was converted to.</param>
		/// <exception cref="System.NotImplementedException">Getting thrown if the AutomaticUnit flag is set.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static void ToUserValueAndUnitWithSignificantPlaces(double SIvalue, Quantity quantity, int stellen, out string userValue, out string userUnit, IFormatProvider provider = null) {
			if(WithAutomaticUnit) { throw new NotImplementedException(StringLiterals.Get(18450)); }
			if(provider == null) provider = CultureInfo.CurrentCulture;

			userValue			= FormatNumberSpecial(ToUserValue(SIvalue, quantity), stellen, provider);
			userUnit			= Repository.GetStandardUnit(CurrentSystem.ID, quantity.ID).Symbol;
			userValue			= WithGroupSeparator ? Group(userValue, provider) : userValue;
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="stellen">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>A string containing the converted value and the according unit symbol.</returns>
		/// <exception cref="System.NotImplementedException">Getting thrown if the AutomaticUnit flag is set.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueAndUnitWithDecimalPlaces(double SIvalue, Quantity quantity, int stellen, IFormatProvider provider = null) {
			if(WithAutomaticUnit) { throw new NotImplementedException(StringLiterals.Get(18556)); }
			if(provider == null) provider = CultureInfo.CurrentCulture;

			string userValue = ToUserValue(SIvalue, quantity).ToString(string.Format(StringLiterals.Get(18662), stellen), provider);
			string userUnit = Repository.GetStandardUnit(CurrentSystem.ID, quantity.ID).Symbol;
			userValue = WithGroupSeparator ? Group(userValue, provider) : userValue;

			// Value and symbol are joined by a fixed literal from the resources, not by anything
			// from the provider.
			return userValue + StringLiterals.Get(18674) + userUnit;
		}

		/// <summary>
		/// Converts the provided value according to the given quantity and unit system.
		/// </summary>
		/// <param name="SIvalue">Value to convert to user unit.</param>
		/// <param name="quantity">Type of quantity of the value.</param>
		/// <param name="stellen">Number of decimal places after the comma.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>A string containing the converted value and the according unit symbol.</returns>
		/// <exception cref="System.NotImplementedException">Getting thrown if the AutomaticUnit flag is set.</exception>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public static string ToUserValueAndUnitWithSignificantPlaces(double SIvalue, Quantity quantity, int stellen, IFormatProvider provider = null) {
			if(WithAutomaticUnit) { throw new NotImplementedException(StringLiterals.Get(18680)); }
			if(provider == null) provider = CultureInfo.CurrentCulture;

			string userValue = FormatNumberSpecial(ToUserValue(SIvalue, quantity), stellen, provider);
			string userUnit = Repository.GetStandardUnit(CurrentSystem.ID, quantity.ID).Symbol;
			userValue = WithGroupSeparator ? Group(userValue, provider) : userValue;

			return userValue + StringLiterals.Get(18786) + userUnit;
		}
		#endregion

		#region Helpers

		/// <summary>
		/// Formats a value given with significant places to a string.
		/// </summary>
		/// <param name="value">Value to format.</param>
		/// <param name="places">Number of significant places.</param>
		/// <param name="provider">What culture's formatting should be used to interpret the value as string.</param>
		/// <returns>The formatted value.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static string FormatNumberSpecial(double value, int places, IFormatProvider provider) {
			// Formats with a count of significant digits rather than a fixed count of decimal
			// places; the number of decimals in the format depends on the magnitude of the value.
			int size, need;

			string format = StringLiterals.Get(18792);

			// Zero is handled apart because Log10(0) is negative infinity, which would make size
			// meaningless.
			if (value != 0.0) {
				// Number of digits before the decimal point, taken from the base-10 exponent. For
				// 1234.5, Log10 is about 3.09, floor gives 3, plus one gives 4; for 0.0123, Log10
				// is about -1.91, floor gives -2, so size is -1.
				size = (int)Math.Round(Math.Floor(Math.Log10(Math.Abs(value))) + 1);
				// Significant places still to show after the decimal point. With places 3, 0.0123
				// gives need 4, so 0.0123 keeps three significant digits.
				need = places - size;

				// More integer digits than significant places: the surplus digits are rounded away
				// instead of shown. With places 2, 1234.5 gives need -2, so the value becomes
				// Math.Round(12.345) * 100 = 1200.
				if (need < 0) {
					// Math.Round here uses the default banker's rounding, so a tie such as 12.5
					// goes to the even neighbour 12.
					value = Math.Round(value / PotenzBasis10(-need)) * PotenzBasis10(-need);

					format += StringLiterals.Get(18798);
				} else {
					format += need;
				}
			} else 
				format += (places-1);

			return value.ToString(format, provider);
		}

		/// <summary>
		/// Returns the potency of 10 with the supplied exponent.
		/// </summary>
		/// <param name="wert">The potency.</param>
		/// <returns>The potency as double.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static double PotenzBasis10(int wert) {
			// Builds 10 to an integer power by repeated multiplication; a negative exponent gives
			// the reciprocal, so -3 gives 1 / 1000 and 0 gives 1.
			bool invert = false;
			if(wert < 0) {
				invert = true;
				wert *= -1;
			}

			double ret = 1.0;

			// The loop runs once per unit of the exponent, so the cost grows with its size.
			while(wert-- > 0) {
				ret *= 10.0;
			}

			if(invert) {
				return 1.0 / ret;
			}

			return ret;
		}

		/// <summary>
		/// This method groups a string representing a double value with every 3rd digit.
		/// </summary>
		/// <param name="value">The string to group.</param>
		/// <param name="groupProvider">The format provider whose separators are used.</param>
		/// <returns>The grouped string.</returns>
		[MethodImpl(MethodImplOptions.NoInlining)]
		private static string Group(string value, IFormatProvider groupProvider) {
			// Puts group separators into an already formatted number, every third digit left of
			// the decimal separator; digits after it are left alone.
			string result = value.Trim();
			bool hadMinus = false;

			string decSeperator,groupSeperator;
			// A CultureInfo supplies its own separators; any other provider is asked for its
			// NumberFormatInfo, falling back to the current culture's when it gives none.
			if (groupProvider is CultureInfo) {
				decSeperator = ((CultureInfo)groupProvider).NumberFormat.NumberDecimalSeparator;
				groupSeperator = ((CultureInfo)groupProvider).NumberFormat.NumberGroupSeparator;
			} else {
				decSeperator = NumberFormatInfo.GetInstance(groupProvider).NumberDecimalSeparator;
				groupSeperator = NumberFormatInfo.GetInstance(groupProvider).NumberGroupSeparator;
			}

			// The sign is taken off first so that the three-digit steps count only digits; it is
			// put back after grouping. An empty or all-blank value has no first character and
			// throws IndexOutOfRangeException here.
			if(result[0] == '-') {
				hadMinus = true;
				result = result.Substring(1);
			}

			int idx = result.IndexOf(decSeperator);
			// Grouping starts three characters left of the decimal separator, or of the end when
			// there is none. For "1234567.89" the separator is at 7, so separators go in at 4 and
			// then at 1, giving "1,234,567.89" with a comma as group separator.
			int iterRight = (idx==-1)?result.Length-3:idx-3;
			// Inserting moves from right to left, so each insert only shifts text to its right and
			// the positions still to visit stay valid. The test against zero keeps a separator
			// from being put in front of the first digit.
			while(iterRight > 0) {
				result = result.Insert(iterRight, groupSeperator);
				iterRight -= 3;
			}

			if(hadMinus) result = result.Insert(0, StringLiterals.Get(18804));

			return result;
		}
		#endregion
	}
}
