/*
 * Defines a singleton context type created once in the static constructor, with empty min and max
 * strings and an initial value string that state variables use when not given one.
 */
namespace QuareTix.Simulation
{
    /// <summary>
    /// Power 
    /// </summary>
    public class PowerContext : ContextType
    {
        private static readonly PowerContext instance;

        private PowerContext()
        {
            name = "Power";
            unit = "W";
            minValue = "";
            maxValue = "";
            initialValue = "8.70016860777347E-09";
        }

        public static PowerContext Instance
        {
            get { return instance; }
        }

        static PowerContext()
        {
            instance = new PowerContext();
        }
    }
}
