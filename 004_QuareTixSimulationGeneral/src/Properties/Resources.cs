/*
 * Gives fixed texts through static getters. Every getter returns exactly its own property name, so
 * a text never differs from the identifier used to fetch it, and no resource file or culture is
 * consulted. The names cover a difference block, an on/off controller, spectral losses, and the
 * horizontal radiation ports and parameters.
 */
namespace QuareTix.SimulationGeneral.Properties
{
    /// <summary>
    /// Stand-in for the designer class of the absent Resources.resx: each text is the plain name
    /// of its entry.
    /// </summary>
    internal static class Resources
    {
        /// <summary>
        /// Each text is a literal, so renaming a property does not change the text a caller
        /// receives; the two must be edited together to stay equal.
        /// </summary>
        internal static string Differenzausgabe { get { return "Differenzausgabe"; } }
        internal static string Minuend { get { return "Minuend"; } }
        /// <summary>
        /// The OnOffController texts share one prefix, so the entries of that controller sort and
        /// search together.
        /// </summary>
        internal static string OnOffController { get { return "OnOffController"; } }
        internal static string OnOffControllerIn { get { return "OnOffControllerIn"; } }
        internal static string OnOffControllerRegelgroesse { get { return "OnOffControllerRegelgroesse"; } }
        internal static string OnOffControllerUntererSchaltwert { get { return "OnOffControllerUntererSchaltwert"; } }
        internal static string OnOffControllerVentilOut { get { return "OnOffControllerVentilOut"; } }
        internal static string OnOffControllerZeitwertReihe { get { return "OnOffControllerZeitwertReihe"; } }
        /// <summary>
        /// The text keeps this identifier's exact casing, REglerOberesSchaltwert; an ordinal
        /// comparison must use the same spelling.
        /// </summary>
        internal static string REglerOberesSchaltwert { get { return "REglerOberesSchaltwert"; } }
        internal static string RadiationExtaterrestrischIn { get { return "RadiationExtaterrestrischIn"; } }
        internal static string Subtrahend { get { return "Subtrahend"; } }
        internal static string VerlusteSpektralFaktor { get { return "VerlusteSpektralFaktor"; } }
        /// <summary>
        /// These long names differ from the short port texts in Strings, such as Ein, EOut and
        /// EdiffusOut. An ordinal comparison between the two sets never matches, so a caller must
        /// use the set its counterpart uses.
        /// </summary>
        internal static string _Einstrahlung_Horizontal_Komponente_Parameter_er_Spektrumsfaktor_Faktor0 { get { return "_Einstrahlung_Horizontal_Komponente_Parameter_er_Spektrumsfaktor_Faktor0"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_AzimutSonneIn { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_AzimutSonneIn"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungExtrateristrischIn { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungExtrateristrischIn"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungIn { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungIn"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOut { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOut"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDiffus { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDiffus"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDirekt { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_EinstrahlungOutDirekt"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_HoehenWinkelSonneIn { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_HoehenWinkelSonneIn"; } }
        internal static string _Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_StrahlungsenergieOut { get { return "_Einstrahlung_Horizontal_Komponente_Ports_Einstrahlung_StrahlungsenergieOut"; } }
        internal static string haben { get { return "haben"; } }
        internal static string theAktuellerIndex { get { return "theAktuellerIndex"; } }
    }
}
