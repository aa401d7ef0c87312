/*
 * Offers one shared radiation energy context in J/(m²) with no bounds and initial value 0. The
 * constructor is private, so callers use Instance.
 */
namespace QuareTix.Simulation
{
    public class RadiationEnergyContext : ContextType
    {
        private static readonly RadiationEnergyContext instance = new RadiationEnergyContext();

        private RadiationEnergyContext()
        {
            name = "Strahlungsenergie";
            unit = "J/(m²)";
            minValue = "";
            maxValue = "";
            initialValue = "0";
        }

        public static RadiationEnergyContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
