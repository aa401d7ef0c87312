namespace QuareTix.SimulationElectricalSystems
{
    using QuareTix.Simulation;

    /// <summary>
    /// A context which represents the time of day.
    /// </summary>
    public class DayTime : ContextType
    {
        private DayTime()
        {
            // Name and unit are stored as the literal strings shown; the limits and initial value
            // stay empty.
            name = "Zeit";
            unit = "min";
            minValue = "";
            maxValue = "";
            initialValue = "";
        }

        /// <summary>
        /// Gets an instance of this context
        /// </summary>
        public static DayTime Instance
        {
            get { return instance; }
        }
        /// <summary>
        /// The single shared instance is created eagerly; the private constructor keeps every user
        /// on this one object.
        /// </summary>
        private static readonly DayTime instance = new DayTime();
    }
}
