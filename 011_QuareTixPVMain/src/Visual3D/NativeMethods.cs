/*
 * Chooses between the kernel32 and libdl entry points from the platform at each call, so callers
 * use one set of methods. Load, lookup and free all pass the same opaque module handle.
 */
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace QuareTix.PV.Main.Visual3D
{
    /// <summary>
    /// Loads the native 3D component and finds its entry points (Visual3DViewLoader): kernel32 on
    /// Windows, libdl elsewhere. A bare file name is looked up beside the program first.
    /// </summary>
    internal static class NativeMethods
    {
        /// <summary>
        /// dlopen flag that resolves all symbols at load time rather than on first use.
        /// </summary>
        private const int RTLD_NOW = 2;

        private static bool IsWindows
        {
            get { return Environment.OSVersion.Platform == PlatformID.Win32NT; }
        }

        public static IntPtr LoadLibrary(string fileName)
        {
            if (IsWindows)
            {
                return LoadLibraryW(fileName);
            }
            // A file in the program's base directory is used first; otherwise the name goes to
            // dlopen unchanged, which searches the system library paths.
            string besideProgram = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, fileName);
            return dlopen(File.Exists(besideProgram) ? besideProgram : fileName, RTLD_NOW);
        }

        public static IntPtr GetProcAddress(IntPtr module, string procName)
        {
            return IsWindows ? GetProcAddressW(module, procName) : dlsym(module, procName);
        }

        public static bool FreeLibrary(IntPtr module)
        {
            if (module == IntPtr.Zero)
            {
                return false;
            }
            // dlclose returns 0 on success, which is mapped to true like FreeLibrary.
            return IsWindows ? FreeLibraryW(module) : dlclose(module) == 0;
        }

        [DllImport("kernel32", EntryPoint = "LoadLibraryW", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern IntPtr LoadLibraryW(string fileName);

        /// <summary>
        /// GetProcAddress takes only ANSI names, so the name is marshalled as ANSI.
        /// </summary>
        [DllImport("kernel32", EntryPoint = "GetProcAddress", CharSet = CharSet.Ansi, SetLastError = true)]
        private static extern IntPtr GetProcAddressW(IntPtr module, string procName);

        [DllImport("kernel32", EntryPoint = "FreeLibrary", SetLastError = true)]
        private static extern bool FreeLibraryW(IntPtr module);

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlopen(string fileName, int flags);

        [DllImport("libdl.so.2")]
        private static extern IntPtr dlsym(IntPtr module, string symbol);

        [DllImport("libdl.so.2")]
        private static extern int dlclose(IntPtr module);
    }
}
