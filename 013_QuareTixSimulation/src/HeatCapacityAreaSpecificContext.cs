/*
 * Defines a singleton context type created once in the static constructor, with a min string of
 * "-1e-9", an empty max string and "100" as the initial value that state variables fall back to.
 */
namespace QuareTix.Simulation
{
    public class HeatCapacityAreaSpecificContext : ContextType
    {
        private static readonly HeatCapacityAreaSpecificContext instance;

        private HeatCapacityAreaSpecificContext()
        {
            name = "area temperature";
            unit = "W/(m·K)";
            minValue = "-1e-9";
            maxValue = "";
            initialValue = "100";
        }

        public static HeatCapacityAreaSpecificContext Instance
        {
            get { return instance; }
        }

        static HeatCapacityAreaSpecificContext()
        {
            instance = new HeatCapacityAreaSpecificContext();
        }
    }
}
