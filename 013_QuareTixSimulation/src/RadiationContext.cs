/*
 * Defines a singleton context type built once by its static constructor, with empty bounds and an
 * initial value string that state variables fall back to.
 */
namespace QuareTix.Simulation
{
    public class RadiationContext : ContextType
    {
        private static readonly RadiationContext instance;

        private RadiationContext()
        {
            name = "Radiosity";
            unit = "W/m2";
            minValue = "";
            maxValue = "";
            initialValue = "8.70016860777347E-09";
        }

        public static RadiationContext Instance
        {
            get { return instance; }
        }

        static RadiationContext()
        {
            instance = new RadiationContext();
        }
    }
}
