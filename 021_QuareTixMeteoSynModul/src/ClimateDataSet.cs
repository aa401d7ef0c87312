/*
 * Pairs a location with its list of hourly climate rows.
 */
using System.Collections.Generic;

namespace QuareTix.MeteoSynModul
{
    public class ClimateDataSet
    {
        /// <summary>
        /// Stundenwerte
        /// </summary>
        public List<ClimateDataRow> Hours { get; set; }

        public Location Location { get; set; }
    }
}
