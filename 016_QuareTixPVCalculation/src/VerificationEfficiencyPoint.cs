/*
 * Holds one pair of efficiency values, EtaX and EtaY, as doubles.
 */
namespace QuareTix.PV.Calculation
{
    public  class VerificationEfficiencyPoint
    {
        public double EtaX { set; get; }
        public double EtaY { set; get; }
    }
}
