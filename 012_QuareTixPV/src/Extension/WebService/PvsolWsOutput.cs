/*
 * Reply of CalculatePvSystem, copied field by field from the controller's results.
 */
namespace QuareTix.PV.Extension.WebService
{
    public class PvsolWsOutput
    {
        public PvsolWsOutput()
        { }

        public double Co2Savings { get; set; }
        public double AnualYield { get; set; }
    }
}
