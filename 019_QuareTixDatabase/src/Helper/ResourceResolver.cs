using System;
using System.IO;
using System.Reflection;

namespace QuareTix.Database.Helper
{
    /// <summary>
    /// Class to resolve a path to a given resource.
    /// </summary>
    public static class ResourceResolver
    {
        /// <summary>
        /// Assembly resource path to this assembly
        /// </summary>
        public const string AssemblyResourcePath = "QuareTix.Database";
        /// <summary>
        /// Embedded resource names use dots where folders would use slashes, e.g. "Sql.init.sql"
        /// becomes "QuareTix.Database.Sql.init.sql".
        /// </summary>
        private const string ResourcePathSeparator = ".";

        /// <summary>
        /// Gets the resource stream for the requested resource file path.
        /// </summary>
        /// <param name="pathToResource">
        /// Path to the requested resource.
        /// </param>
        /// <returns>
        /// stream to the requested resource.
        /// </returns>
        public static Stream GetResourceStream(string pathToResource)
        {
            // GetManifestResourceStream returns null when no resource has this name, so callers
            // must check the result.
            return Assembly.GetExecutingAssembly().GetManifestResourceStream(CombineResources(AssemblyResourcePath, pathToResource));
        }

        /// <summary>
        /// Gets the resource path.
        /// </summary>
        /// <param name="resource">
        /// The resource.
        /// </param>
        /// <returns>
        /// The resource path.
        /// </returns>
        public static string GetPathToResource(string resource)
        {
            return CombineResources(AssemblyResourcePath, resource);
        }

        private static string CombineResources(string resourcePath, string combineWith)
        {
            string uri = resourcePath;
            // A separator is added only if the prefix lacks one, so "A." plus "b" gives "A.b", not
            // "A..b". No leading dot is removed from combineWith.
            if (!resourcePath.EndsWith(ResourcePathSeparator))
                uri += ResourcePathSeparator;
            return uri + combineWith;
        }
    }
}
