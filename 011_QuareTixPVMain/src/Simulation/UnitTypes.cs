namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Decimal places of result values in the current unit system, per kind of value.
    /// </summary>
    public static class UnitTypes
    {
        public const int Radiation = 2;
    }
}
