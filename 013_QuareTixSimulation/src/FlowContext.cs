/*
 * Supplies one shared Flow context in m³/s, bounded from 0 to 100 with initial value 0. It is
 * built once at type load and exposed by Instance.
 */
namespace QuareTix.Simulation
{
    public class FlowContext : ContextType
    {
        private static readonly FlowContext instance = new FlowContext();

        private FlowContext()
        {
            name = "Flow";
            unit = "m³/s";
            minValue = "0".ToString();
            maxValue = "100".ToString();
            initialValue = "0";
        }

        public static FlowContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
