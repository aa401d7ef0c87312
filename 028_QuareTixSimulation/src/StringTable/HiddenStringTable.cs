// Stand-in for the absent string table of this assembly. The real class hides the framework's
// own texts behind numbers; they are not recovered here. Every call returns an opaque
// placeholder made from the number alone.
namespace HiddenStrings
{
    internal static class HiddenStringTable
    {
        internal static string Get(int number)
        {
            return "s" + number.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
