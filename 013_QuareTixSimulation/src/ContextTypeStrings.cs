/*
 * Hands out fixed text values (name, unit and, for some types, minimum, maximum and initial value)
 * for eight context types. Each method returns a literal. Numbers are written as plain invariant
 * text such as "0" and "1".
 */
namespace QuareTix.Simulation
{
    /// <summary>
    /// Names, units, bounds and initial values of the context types that read them from here
    /// (Weight, Faktor0bis1, FaktorByTemperature, GuidContext, IndikatorNumber, Length,
    /// NoticeContext, VoltageByTemperature).
    /// </summary>
    internal static class ContextTypeStrings
    {
        /// <summary>
        /// Weight has a lower bound of 0 but no upper bound.
        /// </summary>
        internal static string WeightName() { return "Weight"; }
        internal static string WeightUnit() { return "kg"; }
        internal static string WeightMinValue() { return "0"; }
        internal static string WeightInitialValue() { return "0"; }

        internal static string Faktor0bis1Name() { return "Faktor0bis1"; }
        internal static string Faktor0bis1Unit() { return "[-]"; }
        internal static string Faktor0bis1MinValue() { return "0"; }
        /// <summary>
        /// Faktor0bis1 is the only type here with both bounds, so its range is 0 to 1.
        /// </summary>
        internal static string Faktor0bis1MaxValue() { return "1"; }
        internal static string Faktor0bis1InitialValue() { return "0"; }

        /// <summary>
        /// FaktorByTemperature and VoltageByTemperature have units per kelvin and no bounds.
        /// </summary>
        internal static string FaktorByTemperatureName() { return "FaktorByTemperature"; }
        internal static string FaktorByTemperatureUnit() { return "1/K"; }
        internal static string FaktorByTemperatureInitialValue() { return "0"; }

        /// <summary>
        /// The returned name is "Guid", not the method's prefix. Like Notice, this type has no
        /// initial value here.
        /// </summary>
        internal static string GuidContextName() { return "Guid"; }
        internal static string GuidContextUnit() { return "[-]"; }

        internal static string IndikatorNumberName() { return "IndikatorNumber"; }
        internal static string IndikatorNumberUnit() { return "NR"; }
        internal static string IndikatorNumberInitialValue() { return "0"; }

        internal static string LengthName() { return "Length"; }
        internal static string LengthUnit() { return "m"; }
        internal static string LengthInitialValue() { return "0"; }

        /// <summary>
        /// The returned name is "Notice", not the method's prefix.
        /// </summary>
        internal static string NoticeContextName() { return "Notice"; }
        internal static string NoticeContextUnit() { return "[-]"; }

        internal static string VoltageByTemperatureName() { return "VoltageByTemperature"; }
        internal static string VoltageByTemperatureUnit() { return "V/K"; }
        internal static string VoltageByTemperatureInitialValue() { return "0"; }
    }
}
