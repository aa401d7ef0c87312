/*
 * Returns the executing assembly's version as a four-part dotted string through Version.ToString.
 */
using System.Reflection;
using log4net;

namespace QuareTix.MeteoSynModul
{
    public class Info
    {
        public static string GetVersionString()
        {
            Assembly assembly = Assembly.GetExecutingAssembly();
            return assembly.GetName().Version.ToString();
        }
    }
}
