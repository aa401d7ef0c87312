namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Switches of the off-grid result evaluation.
    /// </summary>
    public static class GlobalControl
    {
        /// <summary>Whether the battery lifetimes are marked as recalculated after a run.</summary>
        public static bool OUTPUT_ON = true;
    }
}
