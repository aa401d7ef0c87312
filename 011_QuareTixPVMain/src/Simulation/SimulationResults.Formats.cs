namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Number formats of the energy balance rows: values with the row's decimals, relations as
    /// percentages with the row's decimals.
    /// </summary>
    public partial class SimulationResults
    {
        private const string ResultFormatString = "{0:0.";
        private const string ResultFormatDigit = "0";
        private const string ResultPostSum = "}";
        private const string ResultFormatStringFirstPart = "{0:N";
        private const string ResultFormatStringSecondPart = "}";
        private const string ResultStringPercentFormatStringStart = "{0:0.";
        private const string ResultStringPercentFormatStringEnd = "%}";
    }
}
