// Stand-ins for the two absent string tables of this assembly. The real classes hide some port,
// parameter and state variable names behind numbers; they are not recovered here. Every call
// returns an opaque placeholder made from the number alone.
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

namespace QuareTix.SimulationElectricalSystems
{
    internal static class EncodedStrings
    {
        internal static string Get(int number)
        {
            return "e" + number.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
