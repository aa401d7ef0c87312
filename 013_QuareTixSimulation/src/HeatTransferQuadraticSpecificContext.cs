/*
 * Defines a singleton context type built once by its static constructor. The private constructor
 * means no other instance can be made. It sets a min string of "-1e-9", an empty max string and
 * "0.00238" as the initial value that state variables use when not given one.
 */
namespace QuareTix.Simulation
{
    /// <summary>
    /// HeatTransfer Quadratic Specific
    /// </summary>
    public class HeatTransferQuadraticSpecificContext : ContextType
    {
        private static readonly HeatTransferQuadraticSpecificContext instance;

        private HeatTransferQuadraticSpecificContext()
        {
            name = "HeatTransferQuadraticSpecific";
            unit = "W/(m²·K²)";
            minValue = "-1e-9";
            maxValue = "";
            initialValue = "0.00238";
        }

        public static HeatTransferQuadraticSpecificContext Instance
        {
            get { return instance; }
        }

        static HeatTransferQuadraticSpecificContext()
        {
            instance = new HeatTransferQuadraticSpecificContext();
        }
    }
}
