/*
 * Defines a singleton context type built once by the static constructor, with empty min and max
 * strings and "0.001" as the initial value that state variables fall back to.
 */
namespace QuareTix.Simulation
{
    public class CurrentByTemperature : ContextType
    {
        private static readonly CurrentByTemperature instance;

        private CurrentByTemperature()
        {
            name = "CurrentByTemperature";
            unit = "A/°C";
            minValue = "";
            maxValue = "";
            initialValue = "0.001";
        }

        public static CurrentByTemperature Instance
        {
            get { return instance; }
        }

        static CurrentByTemperature()
        {
            instance = new CurrentByTemperature();
        }
    }
}
