/*
 * Defines a singleton context type whose static constructor builds the one instance with a name, a
 * unit, empty min and max strings, and an initial value string that state variables fall back to.
 */
namespace QuareTix.Simulation
{
    /// <summary>
    /// Capacitance 
    /// </summary>
    public class Capacitance : ContextType
    {
        private static readonly Capacitance instance;

        private Capacitance()
        {
            name = "Capacitance";
            unit = "WMIN/°C";
            minValue = "";
            maxValue = "";
            initialValue = "8.70016860777347E-09";
        }

        public static Capacitance Instance
        {
            get { return instance; }
        }

        static Capacitance()
        {
            instance = new Capacitance();
        }
    }
}
