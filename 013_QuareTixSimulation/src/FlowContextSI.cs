/*
 * Defines a singleton context type built once by the static constructor, with min and max strings
 * of "-1e20" and "1e20" and an initial value string that state variables fall back to.
 */
namespace QuareTix.Simulation
{
    /// <summary>
    /// Enthalpy Rate Flow - SI
    /// </summary>
    public class FlowContextSI : ContextType
    {
        private static readonly FlowContextSI instance;

        private FlowContextSI()
        {
            name = "Enthalpy Rate Flow";
            unit = "W";
            minValue = "-1e20";
            maxValue = "1e20";
            initialValue = "1e-20";
        }

        public static FlowContextSI Instance
        {
            get { return instance; }
        }

        static FlowContextSI()
        {
            instance = new FlowContextSI();
        }
    }
}
