// Stand-in for the string decoder that the obfuscated build carried (it stood as
// global::Resources.StringLiterals; a global namespace "Resources" would hide the callers' own
// Properties.Resources classes, so it lives in this assembly's namespace). The texts are not
// restored: each call returns an opaque placeholder made from its number.
namespace QuareTix.Common.UnitConversion
{
    internal static class StringLiterals
    {
        public static string Get(int id)
        {
            return "StringLiteral" + id.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
