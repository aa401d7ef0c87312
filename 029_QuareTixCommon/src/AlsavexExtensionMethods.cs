using System;
using System.Globalization;
using System.Linq.Expressions;

namespace QuareTix.Common
{
    /// <summary>
    /// Conversion helpers used throughout the program. Everything named "Inv" and every
    /// string-to-number or number-to-string conversion here uses the invariant culture, so files
    /// written on one locale read back the same on any other. Parsing follows
    /// <see cref="Convert"/>: a null text gives the type's default, text that is not a valid
    /// number throws <see cref="FormatException"/>. ToCurrencyString and ToYesNoString are for
    /// display and use the current culture.
    /// </summary>
    public static class AlsavexExtensionMethods
    {
        private static readonly CultureInfo Inv = CultureInfo.InvariantCulture;

        #region Member names

        /// <summary>Name of the member that the expression reads, e.g. FieldName(m, x => x.Power) gives "Power".</summary>
        public static string FieldName<T, TP>(this T obj, Expression<Func<T, TP>> expression)
        {
            Expression body = expression.Body;
            while (body is UnaryExpression unary)
            {
                body = unary.Operand;
            }
            if (body is MemberExpression member)
            {
                return member.Member.Name;
            }
            if (body is MethodCallExpression call)
            {
                return call.Method.Name;
            }
            throw new ArgumentException("The expression does not read a member.", nameof(expression));
        }

        #endregion

        #region To string

        public static string ToInvString(this double value)
        {
            return value.ToString(Inv);
        }

        public static string ToInvString(this double? value)
        {
            return value.HasValue ? value.Value.ToString(Inv) : null;
        }

        public static string ToInvString(this float value)
        {
            return value.ToString(Inv);
        }

        public static string ToInvString(this decimal value)
        {
            return value.ToString(Inv);
        }

        public static string ToInvString(this int value)
        {
            return value.ToString(Inv);
        }

        public static string ToInvString(this long value)
        {
            return value.ToString(Inv);
        }

        public static string ToInvString(this bool value)
        {
            return value.ToString(Inv);
        }

        public static string ToInvString(this DateTime value)
        {
            return value.ToString(Inv);
        }

        /// <summary>Date and time as invariant text; <see cref="ToDateTime"/> reads it back.</summary>
        public static string ToInvariantDate(this DateTime value)
        {
            return value.ToString(Inv);
        }

        /// <summary>Amount with the current culture's currency symbol, two decimals.</summary>
        public static string ToCurrencyString(this double value)
        {
            return value.ToString("C2", CultureInfo.CurrentCulture);
        }

        public static string ToYesNoString(this bool value)
        {
            return value ? "Yes" : "No";
        }

        #endregion

        #region From string

        /// <summary>True for a null or empty text.</summary>
        public static bool IsEmpty(this string value)
        {
            return string.IsNullOrEmpty(value);
        }

        public static double ToDouble(this string value)
        {
            return Convert.ToDouble(value, Inv);
        }

        public static float ToFloat(this string value)
        {
            return Convert.ToSingle(value, Inv);
        }

        public static int ToInt(this string value)
        {
            return Convert.ToInt32(value, Inv);
        }

        /// <summary>"True"/"False" in any case, or "1"/"0" as XML writes booleans; null gives false.</summary>
        public static bool ToBool(this string value)
        {
            if (value == null)
            {
                return false;
            }
            string text = value.Trim();
            if (text == "1")
            {
                return true;
            }
            if (text == "0")
            {
                return false;
            }
            return bool.Parse(text);
        }

        public static DateTime ToDateTime(this string value)
        {
            return Convert.ToDateTime(value, Inv);
        }

        public static DateTime ToInvDateTime(this string value)
        {
            return DateTime.Parse(value, Inv);
        }

        public static double RoundToDouble(this string value)
        {
            return value.ToDouble();
        }

        /// <summary>Time of day as invariant "HH:mm" text, e.g. from a time editor's value (a DateTime or a text such as "9:0").</summary>
        public static string ToInvariantTime(this object value)
        {
            return Convert.ToDateTime(value, Inv).ToString("HH:mm", Inv);
        }

        #endregion

        #region Numbers

        /// <summary>Rounds to the given number of decimals (Math.Round, midpoint to even).</summary>
        public static double Round(this double value, int digits)
        {
            return Math.Round(value, digits);
        }

        /// <summary>Nearest whole number (Math.Round, midpoint to even).</summary>
        public static double Round(this double value)
        {
            return Math.Round(value);
        }

        /// <summary>Nearest whole number, as <see cref="Round(double)"/>.</summary>
        public static double RoundToDouble(this double value)
        {
            return Math.Round(value);
        }

        /// <summary>Nearest whole number, midpoint to even (as Convert.ToInt32).</summary>
        public static int ToInt(this double value)
        {
            return Convert.ToInt32(value);
        }

        public static int ToInt(this float value)
        {
            return Convert.ToInt32(value);
        }

        public static float ToFloat(this double value)
        {
            return (float)value;
        }

        public static float ToFloat(this double? value)
        {
            return (float)value.GetValueOrDefault();
        }

        public static float ToFloat(this int value)
        {
            return value;
        }

        public static double ToDouble(this int value)
        {
            return value;
        }

        /// <summary>The float's shortest text read as double, so 0.1f gives 0.1 rather than 0.100000001490116.</summary>
        public static double ToDouble(this float value)
        {
            return double.Parse(value.ToString("R", Inv), Inv);
        }

        public static double ToDouble(this double? value)
        {
            return value.GetValueOrDefault();
        }

        public static bool ToBool(this int value)
        {
            return value != 0;
        }

        #endregion

        #region Any value (editor and grid cell values, nullable and other number types)

        /// <summary>Text of a value in invariant culture; null stays null.</summary>
        public static string ToInvString(this object value)
        {
            var formattable = value as IFormattable;
            return formattable != null ? formattable.ToString(null, Inv) : value?.ToString();
        }

        /// <summary>A text is parsed in invariant culture, any other value converted; null gives 0.</summary>
        public static double ToDouble(this object value)
        {
            return Convert.ToDouble(value, Inv);
        }

        public static float ToFloat(this object value)
        {
            return Convert.ToSingle(value, Inv);
        }

        /// <summary>Numbers are rounded to the nearest whole number, midpoint to even.</summary>
        public static int ToInt(this object value)
        {
            return Convert.ToInt32(value, Inv);
        }

        /// <summary>A text as in <see cref="ToBool(string)"/>, numbers other than 0 are true; null gives false.</summary>
        public static bool ToBool(this object value)
        {
            var text = value as string;
            return text != null ? text.ToBool() : Convert.ToBoolean(value, Inv);
        }

        #endregion
    }
}
