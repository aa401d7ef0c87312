/*
 * Defines a singleton context type created once in the static constructor, with empty bounds and
 * an initial value string that state variables use when not given one.
 */
namespace QuareTix.Simulation
{
    public class ExampleContext : ContextType
    {
        private static readonly ExampleContext instance;

        private ExampleContext()
        {
            name = "EXAMPLE";
            unit = "-";
            minValue = "";
            maxValue = "";
            initialValue = "8.67E-09";
        }

        public static ExampleContext Instance
        {
            get { return instance; }
        }

        static ExampleContext()
        {
            instance = new ExampleContext();
        }
    }
}
