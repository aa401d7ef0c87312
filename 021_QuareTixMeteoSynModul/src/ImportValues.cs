/*
 * Pairs a Data block of hourly values with its Location.
 */
namespace QuareTix.MeteoSynModul
{
    public class ImportValues
    {
        public Data Data { get; set; }
        public Location Location { get; set; }
    }
}
