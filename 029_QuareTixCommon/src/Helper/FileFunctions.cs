using System;
using System.IO;
using System.Linq;

namespace QuareTix.Common
{
    /// <summary>File and path helpers.</summary>
    public static class FileFunctions
    {
        /// <summary>True when the file exists and cannot be opened for exclusive read/write (another program holds it).</summary>
        public static bool FileInUse(string fileName)
        {
            if (!File.Exists(fileName))
            {
                return false;
            }
            try
            {
                using (new FileStream(fileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
                {
                }
                return false;
            }
            catch (IOException)
            {
                return true;
            }
            catch (UnauthorizedAccessException)
            {
                return true;
            }
        }

        /// <summary>Same test as <see cref="FileInUse"/>, used before a file is overwritten.</summary>
        public static bool IsFileLocked(string fileName)
        {
            return FileInUse(fileName);
        }

        /// <summary>True when no file can be created in the directory.</summary>
        public static bool IsDirLocked(string directory)
        {
            string probe = Path.Combine(directory, Guid.NewGuid().ToString("N") + ".tmp");
            try
            {
                using (new FileStream(probe, FileMode.CreateNew, FileAccess.Write, FileShare.None, 1, FileOptions.DeleteOnClose))
                {
                }
                return false;
            }
            catch (IOException)
            {
                return true;
            }
            catch (UnauthorizedAccessException)
            {
                return true;
            }
        }

        /// <summary>The path with a directory separator at its end.</summary>
        public static string IncludeSlash(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                return path;
            }
            char last = path[path.Length - 1];
            return last == Path.DirectorySeparatorChar || last == Path.AltDirectorySeparatorChar
                ? path
                : path + Path.DirectorySeparatorChar;
        }

        /// <summary>
        /// Makes a text usable as a file name: every character that a file name may not hold
        /// becomes "_", e.g. "Roof 1/2: East" gives "Roof 1_2_ East".
        /// </summary>
        public static string AdjustPath(string name)
        {
            if (name == null)
            {
                return string.Empty;
            }
            char[] invalid = Path.GetInvalidFileNameChars().Concat(new[] { '\\', '/', ':', '*', '?', '"', '<', '>', '|' }).ToArray();
            return new string(name.Select(c => invalid.Contains(c) ? '_' : c).ToArray()).Trim();
        }
    }
}
