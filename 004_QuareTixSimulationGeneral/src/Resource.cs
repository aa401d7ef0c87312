namespace QuareTix.SimulationGeneral
{
    /// <summary>
    /// Stand-in for the absent resource table of the component names: the text of a key is the
    /// key itself.
    /// </summary>
    internal static class Resource
    {
        internal static string GetString(string key)
        {
            return key;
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
