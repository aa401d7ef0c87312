/*
 * Data holds one year of hourly values, 8760 = 365 × 24, with one array each for F, G, H and T.
 * ClimateDataRow carries those four values for a single hour.
 */
using System.Collections.Generic;


namespace QuareTix.MeteoSynModul
{
    public class Data
    {
        #region Constructors

        public Data()
        {
            G = new double[8760];
            F = new double[8760];
            H = new double[8760];
            T = new double[8760];
            // Only the capacity is set here, so the list starts with no rows.
            Hours = new List<ClimateDataRow>(8760);
        }

        #endregion Constructors

        #region Fields

        public double[] F;
        public double[] G;
        public double[] H;
        public List<ClimateDataRow> Hours;
        public double[] T;

        #endregion Fields
    }

    public class ClimateDataRow
    {
        public double F { get; set; }
        public double G { get; set; }
        public double H { get; set; }
        public double T { get; set; }
    }
}
