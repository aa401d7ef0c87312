/*
 * Holds one shared Energy context in Wh with no bounds and initial value 0. It is created when the
 * type loads and reached only through Instance.
 */
namespace QuareTix.Simulation
{
    public class EnergyContext : ContextType
    {
        private static readonly EnergyContext instance = new EnergyContext();

        private EnergyContext()
        {
            name = "Energy";
            unit = "Wh";
            minValue = "";
            maxValue = "";
            initialValue = "0";
        }

        public static EnergyContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
