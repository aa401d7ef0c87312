/*
 * Holds the STC irradiance, 1000 W/m2, as a read-only property.
 */
namespace QuareTix.PV.Calculation.Simulation
{
    public static class SimulationConstants
    {
        public static double E_STC { get { return 1000; } } //W/m2
    }
}
