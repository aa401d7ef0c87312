/*
 * Holds the yield and CO2 results that the controller exposes after a calculation.
 */
namespace QuareTix.PV.Extension.WebService
{
    public class CalcultionOutput
    {
        public CalcultionOutput()
        { }

        public double Co2Savings { get; set; }

        public double AnualYield { get; set; }
    }
}
