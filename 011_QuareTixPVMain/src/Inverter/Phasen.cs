/*
 * Holds one integer count per phase of a three-phase grid, all starting equal.
 */
namespace QuareTix.PV.Main.Inverter
{
    public class Phasen
    {
        public Phasen(int firstValue)
        {
            Phase1 = Phase2 = Phase3 = firstValue;
        }

        public int Phase1 { get; set; }

        public int Phase2 { get; set; }

        public int Phase3 { get; set; }
    }
}
