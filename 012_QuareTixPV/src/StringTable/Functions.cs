// Stand-in for the absent string table of this assembly. The real class hides the controller's
// texts (file names, separators, XML keys, result names) behind numbers; they are not recovered
// here. Every call returns an opaque placeholder made from the number alone.
namespace StringTable
{
    internal static class Functions
    {
        internal static string GetString(int number)
        {
            return "s" + number.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
