namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Beschreibt, inwiefern Batterieschonbetrieb im System berücksichtigt wird.
    /// </summary>
    public enum Batterieschonbetrieb
    {
        /// <summary>
        /// No explicit values are set, so members number from zero in declaration order; reordering
        /// changes any stored or compared integer values.
        /// </summary>
        KeinSchonbetreib, Stufe1, Stufe2, Stufe3,
    };
}
