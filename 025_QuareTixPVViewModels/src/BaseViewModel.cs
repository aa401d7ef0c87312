namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Base units in which the view models hold their values.
    /// </summary>
    public static class BaseViewModel
    {
        /// <summary>Unit of a generator's fuel consumption values (fuel amount per hour).</summary>
        public const string FuelFlowRateBase = "l/h";
    }
}
