// Stand-ins for the obfuscator's helper classes that Model/Company.cs calls (their code is absent).
// The string table is not decoded: each number gives an opaque placeholder made from it.
namespace HiddenStrings
{
    internal static class HiddenStringTable
    {
        internal static string Get(int id)
        {
            return "S" + id;
        }
    }
}

namespace NEiydwr5Xw3oZNg7Zc
{
    internal static class GVd9yjXN3jMqkMqDAi
    {
        /// <summary>Start-up hook of the obfuscator; nothing to start here.</summary>
        internal static void diyvaldzPmEMU()
        {
        }
    }
}
