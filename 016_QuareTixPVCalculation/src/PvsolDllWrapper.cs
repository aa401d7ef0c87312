/*
 * Declares static P/Invoke entry points into a native library so managed code can open its
 * dialogs, set its language, help file, unit set and module limit, and run its economy
 * calculation, roof export and import. No state is kept on the managed side: each call passes file
 * and folder paths as StringBuilder buffers and returns the native result unchanged.
 */
namespace QuareTix.PV.Calculation
{
    using System.Runtime.InteropServices;
    using System.Text;

    public class PvsolDllWrapper
    {
        #region externalDLL functions

        /// <summary>
        /// Every import names the same relative path, which Windows resolves against the process's
        /// current directory, so a changed working directory can make the first call throw
        /// DllNotFoundException. Each StringBuilder is marshalled as a null-terminated ANSI buffer,
        /// so characters outside the system code page do not survive the call.
        /// </summary>
        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "VerbraucherDialogAufrufen", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern int VerbraucherDialogAufrufen([MarshalAs(UnmanagedType.LPStr)] StringBuilder xmlInputFile, [MarshalAs(UnmanagedType.LPStr)] StringBuilder DirFolderALSAVEX, [MarshalAs(UnmanagedType.LPStr)] StringBuilder DirFolderUSER, [MarshalAs(UnmanagedType.LPStr)] StringBuilder MeteoFile, bool IsEinzelverbraucher);

        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "LastgangDialogAufrufen", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern int LastgangDialogAufrufen([MarshalAs(UnmanagedType.LPStr)] StringBuilder DirFolderALSAVEX, [MarshalAs(UnmanagedType.LPStr)] StringBuilder DirFolderUSER);

        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "SetLanguage_NET", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern void SetLanguage_NET([MarshalAs(UnmanagedType.LPStr)] StringBuilder langID);

        /// <summary>
        /// The int result is handed back untouched; its meaning is decided by the native library,
        /// not by this wrapper.
        /// </summary>
        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "StartEconomyCalculation_NET", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern int StartEconomyCalculation_NET([MarshalAs(UnmanagedType.LPStr)] StringBuilder xmlOeconomyFile, [MarshalAs(UnmanagedType.LPStr)] StringBuilder xmlProjectFile, [MarshalAs(UnmanagedType.LPStr)] StringBuilder AdditionalUserDir);

        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "Export2dRoofAsBmp", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern void Export2dRoofAsBmp([MarshalAs(UnmanagedType.LPStr)] StringBuilder xmlInputFile, [MarshalAs(UnmanagedType.LPStr)] StringBuilder bmpFileName);

        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "StartEconomyCalculation_NET_OhneGui", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern int StartEconomyCalculation_NET_OhneGui([MarshalAs(UnmanagedType.LPStr)] StringBuilder xmlInputFile);

        /// <summary>
        /// A bool return uses the default marshalling as a 4-byte Win32 BOOL, so any nonzero native
        /// value arrives as true.
        /// </summary>
        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "ShowRoofDialog", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern bool ShowRoofDialog([MarshalAs(UnmanagedType.LPStr)] StringBuilder xmlInputFile);

        /// <summary>
        /// The isPremium argument is likewise passed as a 4-byte BOOL, the same as
        /// IsEinzelverbraucher above.
        /// </summary>
        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "ImportFromPvsolPro", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern bool ImportFromPvsolPro([MarshalAs(UnmanagedType.LPStr)] StringBuilder proFolder, [MarshalAs(UnmanagedType.LPStr)] StringBuilder advancedFolder, bool isPremium);

        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "SetHelpFile", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern bool SetHelpFile([MarshalAs(UnmanagedType.LPStr)] StringBuilder helpFile);

        /// <summary>
        /// These two setters take a plain int by value and return nothing, so the caller gets no
        /// sign of whether the native side accepted the value.
        /// </summary>
        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "SetPhysUnitsSet", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern void SetPhysUnitsSet(int unitsSet);

        [DllImport(@".\DLL\Pvsoldll.dll", EntryPoint = "SetMaxCountPVModules", CallingConvention = CallingConvention.StdCall, CharSet = CharSet.Ansi)]
        public static extern void SetMaxCountPVModules(int maxValue);

        #endregion
    }
}
