namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Beschreibt den Betriebszustand des Generators.
    /// </summary>
    public enum Generatorbetrieb
    {
        /// <summary>
        /// Aus is last and not zero, so an unset field defaults to EinWegenSOC.
        /// </summary>
        EinWegenSOC, EinWegenLast, EinWegenBatterieLadung, Aus 
    };
}
