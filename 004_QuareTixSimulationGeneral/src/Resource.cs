namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Stand-in for the absent resource table of the component names: the names under which the
    /// main program's plant builders wire these ports and parameters (its SimDict); any other key
    /// stands for itself.
    /// </summary>
    internal static class Resource
    {
        static readonly System.Collections.Generic.Dictionary<string, string> Texts = new System.Collections.Generic.Dictionary<string, string>
        {
            { "MeteoData_ZeitReihe", "Zeitreihe (h/dd.MM./hh; *=wiederholen)" }, { "MeteoData_einstrahlung", "Einstrahlung (W/m²)" },
            { "MeteoData_temperatur", "Temperatur (°C)" }, { "MeteoData_einstrahlungOut", "EOut" }, { "MeteoData_temperaturOut", "Tout" },
            { "MeteoData_strahlungsEnergieBruttoOut", "strahlungsEnergieBruttoOut" },
            { "Nachfuehrung_artDerNachführung", "Automatische Nachführung" }, { "Nachfuehrung_festerAufstellWinkel", "Aufstellwinkel (°, 0 oben)" },
            { "Nachfuehrung_festerAusrichtungsWinkel", "Ausrichtung (°, 180 Süden)" }, { "Nachfuehrung_hoehenWinkelSonneIn", "hSonneIn" },
            { "Nachfuehrung_azimutSonneIn", "azimutSonneIn" }, { "Nachfuehrung_aufstellWinkelKollektorOut", "aufstellWKollektorOut" },
            { "Nachfuehrung_azimutKollektorOut", "azimutKollektorOut" }, { "KonstanteVorgabe_wert", "()" }, { "KonstanteVorgabe_wertOut", "WertOut" },
        };

        internal static string GetString(string key)
        {
            string text;
            return Texts.TryGetValue(key, out text) ? text : key;
        }
    }

    /// <summary>
    /// Stand-in for the absent string table that hides the names of some ports and parameters
    /// behind numbers. They are not recovered: every call returns an opaque placeholder made from
    /// the number alone.
    /// </summary>
    internal static class StringTable
    {
        internal static string Get(int number)
        {
            return "s" + number.ToString(System.Globalization.CultureInfo.InvariantCulture);
        }
    }
}
