namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Beschreibt die Ladestrategie, die durchlaufen wird, wenn eine Batterie geladen wird.
    /// </summary>
    public enum Ladestrategie
    {
        /// <summary>
        /// Declaration order sets the integer values; BulkPhase is zero and therefore the default
        /// phase.
        /// </summary>
        BulkPhase, Boost, Full, Equalizing, Float
    };
}
