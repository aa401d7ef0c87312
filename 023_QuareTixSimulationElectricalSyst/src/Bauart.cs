namespace QuareTix.SimulationElectricalSystems
{
    /// <summary>
    /// Beschreibt die Bauart der Batterie.
    /// </summary>
    public enum Bauart
    {
        /// <summary>
        /// Geschlossen is first, so it is the zero value and the default for an unset field.
        /// </summary>
        Geschlossen, VerschlossenGel, VerschlossenAGM 
    };

}
