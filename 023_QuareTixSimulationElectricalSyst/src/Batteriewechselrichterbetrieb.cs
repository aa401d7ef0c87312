namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Zeigt, in welcher Lage sich der Batteriewechselrichter befindet.
    /// </summary>
    public enum Batteriewechselrichterbetrieb
    {
        /// <summary>
        /// Members are numbered from zero in declaration order, so normal is the default value of
        /// an uninitialised field.
        /// </summary>
        normal, ueberlast, nachUeberlast ,
    };
}
