// Stand-ins for the two absent string tables of this assembly. The real classes hide some port,
// parameter and state variable names behind numbers; they are not recovered here. Every call
// returns an opaque placeholder made from the number alone.
namespace PMfE6914T6fpFyDb35
{
    internal static class BwIN8DPfyZo0DdGbBJ
    {
        internal static string gMtDuO6g1e(int number)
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
