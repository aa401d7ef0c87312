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

namespace ObfuscatorRuntime
{
    internal static class StartupHook
    {
        /// <summary>Start-up hook of the obfuscator; nothing to start here.</summary>
        internal static void Initialize()
        {
        }
    }
}
