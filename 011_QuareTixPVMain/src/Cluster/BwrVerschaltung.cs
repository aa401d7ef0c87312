/*
 * Holds an OverConsumption value, a WRTypes array and a matching count array HaeufigkeitWRTypes,
 * whose counts are summed into AnzahlWR.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Cluster
{
    public class BwrVerschaltung
    {
        public double OverConsumption { get; set; }
        
        public int AnzahlWR
        {
            get
            {
                int Result = 0;
                // Recomputed on each read, e.g. counts {2, 3} give 5; a null count array throws.
                for (int i = 0; i < HaeufigkeitWRTypes.Length; i++)
                {
                    Result += HaeufigkeitWRTypes[i];
                }
                return Result;
            }
        }
        
        public int[] HaeufigkeitWRTypes { get; set; }
        public int AnzahlWRTypes => WRTypes.Length;
        public int[] WRTypes { get; set; }

        /// <summary>
        /// Stores both arrays by reference.
        /// </summary>
        public BwrVerschaltung(double OverConsumption, int[] WRkinds, int[] AllWRs)
        {
            this.OverConsumption = OverConsumption;
            WRTypes = WRkinds;
            HaeufigkeitWRTypes = AllWRs;
        }
    }
}
