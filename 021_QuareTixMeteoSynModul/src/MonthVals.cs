/*
 * Plain data holder with a string Month, a double G and a string T.
 */
namespace QuareTix.MeteoSynModul
{
    public class MonthVals
    {
        public string Month { get; set; }
        public double G { get; set; }
        public string T { get; set; }
    }
}
