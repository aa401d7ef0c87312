namespace QuareTix.SimulationGeneral.Lang
{
    /// <summary>
    /// Stand-in for the designer class of the absent Strings.resx: each text is the plain name of
    /// its entry.
    /// </summary>
    internal static class Strings
    {
        internal static string Multiplikation_Faktor1 { get { return "Multiplikation_Faktor1"; } }
        internal static string Multiplikation_Faktor2 { get { return "Multiplikation_Faktor2"; } }
        internal static string Multiplikation_Produkt { get { return "Multiplikation_Produkt"; } }
        internal static string clearSkyRadiationOut { get { return "clearSkyRadiationOut"; } }
        internal static string einstrahlungAnisotropStr { get { return "einstrahlungAnisotropStr"; } }
        internal static string einstrahlungAnisotropStrOut { get { return "einstrahlungAnisotropStrOut"; } }
        internal static string einstrahlungBruttoEngOut { get { return "einstrahlungBruttoEngOut"; } }
        internal static string einstrahlungBruttoStrOut { get { return "einstrahlungBruttoStrOut"; } }
        internal static string einstrahlungDiffusOut { get { return "einstrahlungDiffusOut"; } }
        internal static string einstrahlungDirektOut { get { return "einstrahlungDirektOut"; } }
        internal static string einstrahlungIn { get { return "einstrahlungIn"; } }
        internal static string einstrahlungIsotropStr { get { return "einstrahlungIsotropStr"; } }
        internal static string einstrahlungIsotropStrOut { get { return "einstrahlungIsotropStrOut"; } }
        internal static string einstrahlungOut { get { return "einstrahlungOut"; } }
        internal static string einstrahlungSchattierungBasis { get { return "einstrahlungSchattierungBasis"; } }
        internal static string extraterrReflIn { get { return "extraterrReflIn"; } }
        internal static string globalrationAbweichung { get { return "globalrationAbweichung"; } }
        internal static string kt { get { return "kt"; } }
        internal static string sunAzimuth { get { return "sunAzimuth"; } }
        internal static string sunElevation { get { return "sunElevation"; } }
        internal static string wrongShadowing { get { return "wrongShadowing"; } }
    }
}
