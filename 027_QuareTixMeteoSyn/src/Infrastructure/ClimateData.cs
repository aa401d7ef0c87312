/*
 * Carries one location's data through the pipeline steps. The constructor pre-creates Location,
 * WbvHeader and WbvContent, while FileName and MeteonormHours start null until a step sets them.
 */
using QuareTix.Common;

namespace QuareTix.MeteoSyn.Infrastructure
{
    public class ClimateData
    {
        public string FileName { get; set; }
        public Location Location { get; set; }
        public MeteonormHours MeteonormHours { get; set; }

        public WbvContent WbvContent { get; set; }
        public WbvHeader WbvHeader { get; set; }

        public ClimateData()
        {
            Location = new Location();
            WbvContent = new WbvContent();
            WbvHeader = new WbvHeader();
        }
    }
}
