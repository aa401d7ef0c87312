namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Markers and units appended to the labels of the hourly result signals.
    /// </summary>
    public static class ResultConverter
    {
        public const string RESULT_KWH_ICON = "[kWh]";
        public const string ADD_RESULT_ICON = "+";
        public const string UNIT_TEMPERATUR = "°C";
    }
}
