namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// What a result value in the current unit system is read for; the value is the number of
    /// decimal places it is rounded to (SimulationResult.ValueInCurrentUnitSystemAsDouble).
    /// </summary>
    public enum Unit2DecPurpose
    {
        Calculation = 6,
        LargeNumbersDisplay = 0
    }
}
