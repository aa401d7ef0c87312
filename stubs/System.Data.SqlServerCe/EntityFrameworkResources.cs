// Replacement of SQL Server Compact (System.Data.SqlServerCe) over Mono.Data.Sqlite.
// Mono's System.Data.Entity.dll ships without its embedded resources (the CSDL/SSDL/MSL schemas and the SqlClient
// provider manifest), so it cannot load any model. Entity Framework 6 (package EntityFramework) embeds the same files
// under the same names; this hands them to System.Data.Entity through AppDomain.ResourceResolve.
using System.IO;
using System.Reflection;
using System.Threading;

namespace System.Data.SqlServerCe
{
    internal static class EntityFrameworkResources
    {
        private static readonly string[] Holders = { "EntityFramework", "EntityFramework.SqlServer" };
        private static int _installed;

        internal static void Install()
        {
            if (Interlocked.Exchange(ref _installed, 1) == 0)
                AppDomain.CurrentDomain.ResourceResolve += Resolve;
        }

        private static Assembly Resolve(object sender, ResolveEventArgs args)
        {
            if (args.Name == null || !args.Name.StartsWith("System.Data.Resources.", StringComparison.Ordinal)
                || args.RequestingAssembly == null || args.RequestingAssembly.GetName().Name != "System.Data.Entity")
                return null;
            foreach (var holder in Holders)
            {
                var assembly = Load(holder);
                if (assembly != null && assembly.GetManifestResourceInfo(args.Name) != null)
                    return assembly;
            }
            return null;
        }

        private static Assembly Load(string name)
        {
            try
            {
                return Assembly.Load(new AssemblyName(name + ", Version=6.0.0.0, Culture=neutral, PublicKeyToken=b77a5c561934e089"));
            }
            catch (IOException)
            {
                string path = Path.Combine(Path.GetDirectoryName(typeof(EntityFrameworkResources).Assembly.Location) ?? ".", name + ".dll");
                return File.Exists(path) ? Assembly.LoadFrom(path) : null;
            }
        }
    }
}
