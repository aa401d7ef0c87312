/*
 * Holds the three voltages that one calculation returns and the factory caches.
 */
namespace QuareTix.PV.Main.Inverter
{
    public class PruefstellenResultsDTO
    {
        public double U0 { get; set; }

        public double UMax { get; set; }

        public double UMin { get; set; }
    }
}
