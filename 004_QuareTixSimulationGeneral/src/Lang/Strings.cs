/*
 * Gives fixed texts through static getters, with no resource lookup and no culture: each call
 * returns the same literal. Most getters return their own property name, the radiation ports and
 * sun angles return short names instead, and one returns a display label.
 */
namespace QuareTix.SimulationGeneral.Lang
{
    /// <summary>
    /// Stand-in for the designer class of the absent Strings.resx: the port and parameter names of
    /// the horizontal radiation are those the main program's plant builders wire (its SimDict);
    /// every other text is the plain name of its entry.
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
        /// <summary>
        /// Returns EdiffusOut, not the property name; the neighbouring port getters also map to
        /// short forms such as EdirektOut, Ein and EextratIn.
        /// </summary>
        internal static string einstrahlungDiffusOut { get { return "EdiffusOut"; } }
        internal static string einstrahlungDirektOut { get { return "EdirektOut"; } }
        internal static string einstrahlungIn { get { return "Ein"; } }
        internal static string einstrahlungIsotropStr { get { return "einstrahlungIsotropStr"; } }
        internal static string einstrahlungIsotropStrOut { get { return "einstrahlungIsotropStrOut"; } }
        /// <summary>
        /// EOut is the same text that Resource gives for MeteoData_einstrahlungOut, so both outputs
        /// carry one port name.
        /// </summary>
        internal static string einstrahlungOut { get { return "EOut"; } }
        internal static string einstrahlungSchattierungBasis { get { return "einstrahlungSchattierungBasis"; } }
        internal static string extraterrReflIn { get { return "EextratIn"; } }
        /// <summary>
        /// A user-facing label with its unit, not an identifier.
        /// </summary>
        internal static string globalrationAbweichung { get { return "Verluste wegen Spektrumsabweichung (%)"; } }
        internal static string kt { get { return "kt"; } }
        /// <summary>
        /// These are the same texts as Resource's Nachfuehrung_azimutSonneIn and
        /// Nachfuehrung_hoehenWinkelSonneIn entries, so the sun angle ports match by name across
        /// both classes.
        /// </summary>
        internal static string sunAzimuth { get { return "azimutSonneIn"; } }
        internal static string sunElevation { get { return "hSonneIn"; } }
        internal static string wrongShadowing { get { return "wrongShadowing"; } }
    }
}
