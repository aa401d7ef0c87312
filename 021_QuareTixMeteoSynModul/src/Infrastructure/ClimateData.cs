/*
 * Carrier object handed through IOperation steps; the constructor creates Location, WbvContent and
 * WbvHeader, while FileName and MeteonormHours start null.
 */
using QuareTix.Common;

namespace QuareTix.MeteoSynModul.Infrastructure
{
    public class ClimateData
    {
        public ClimateData()
        {
            Location = new Location();
            WbvContent = new WbvContent();
            WbvHeader = new WbvHeader();
        }

        public string FileName { get; set; }
        public Location Location { get; set; }
        public MeteonormHours MeteonormHours { get; set; }
        public WbvContent WbvContent { get; set; }
        public WbvHeader WbvHeader { get; set; }
    }
}
