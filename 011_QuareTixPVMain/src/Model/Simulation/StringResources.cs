namespace QuareTix.PV.Main.Model.Simulation
{
    /// <summary>
    /// Separators of the shading entity's text forms (horizon rows, inverter/MPP keys).
    /// </summary>
    public static class StringResources
    {
        public const string PIPE = "|";
        public const string NUMBER_SIGN = "#";
    }
}
