namespace QuareTix.PV.Main
{
    /// <summary>
    /// The program's own texts (ProgramInfo: mutex name, version folder, trial title). It derives from
    /// Properties.Resources because, inside the QuareTix.PV.Main namespaces, the name Resources finds
    /// this class before any using directive: every Properties.Resources text stays reachable through it.
    /// The texts are in Properties/Resources.resx.
    /// </summary>
    public class Resources : Properties.Resources
    {
        internal Resources()
        {
        }

        public static string Program_MutexName => ResourceManager.GetString("Program_MutexName", Culture);

        public static string Program_ProgrammMajorAndMinor => ResourceManager.GetString("Program_ProgrammMajorAndMinor", Culture);

        public static string Trialprogram => ResourceManager.GetString("Trialprogram", Culture);
    }
}
