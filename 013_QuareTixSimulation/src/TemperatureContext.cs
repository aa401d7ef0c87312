/*
 * Defines a singleton context type created once in the static constructor, with a min string of
 * "0", an empty max string and an initial value string that state variables fall back to.
 */
namespace QuareTix.Simulation
{
    public class TemperatureContext : ContextType
    {
        private static readonly TemperatureContext instance;

        private TemperatureContext()
        {
            name = "Temperature";
            unit = "°C";
            minValue = "0";
            maxValue = "";
            initialValue = "8.70016860777347E-09";
        }

        public static TemperatureContext Instance
        {
            get { return instance; }
        }

        static TemperatureContext()
        {
            instance = new TemperatureContext();
        }
    }
}
