/*
 * Provides one shared Volume context in m³ with minimum 0, no maximum and initial value 1. It is
 * created at type load and reached through Instance.
 */
namespace QuareTix.Simulation
{
    public class VolumeContext : ContextType
    {
        private static readonly VolumeContext instance = new VolumeContext();

        private VolumeContext()
        {
            name = "Volume";
            unit = "m³";
            minValue = "0";
            maxValue = "";
            initialValue = "1";
        }

        public static VolumeContext Instance
        {
            get
            {
                return instance;
            }
        }
    }
}
