namespace QuareTix.PV.Main.Simulation
{
    /// <summary>
    /// Ids of the predefined messages in SimulationsMeldungen.
    /// </summary>
    public static class SimulationMessageIDs
    {
        /// <summary>Fewer than 8760 hourly values: the run was aborted ("Meldung5").</summary>
        public const string NICHT_8760_WERTE = "Meldung5";
    }
}
