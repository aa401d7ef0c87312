/*
 * Defines a singleton context type built once by its static constructor, with empty bounds and "0"
 * as the initial value state variables fall back to.
 */
namespace QuareTix.Simulation
{
    public class NumberOf : ContextType
    {
        private static readonly NumberOf instance;

        private NumberOf()
        {
            name = "NumberOf";
            unit = "NR";
            minValue = "";
            maxValue = "";
            initialValue = "0";
        }

        public static NumberOf Instance
        {
            get { return instance; }
        }

        static NumberOf()
        {
            instance = new NumberOf();
        }
    }
}
