/*
 * Builds product filter predicates for selection lists. One predicate checks bidirectional
 * inverters against the global AC grid settings. Two others check batteries against an inverter's
 * battery input voltage, either for one selected cluster or for every cluster in a list. Each Get
 * method returns a closure over its arguments. When the flag is false, or the product is not of
 * the filtered type, the closure returns true, so those products always pass. The inverter check
 * reads ModelClass.Instance each time the predicate runs, so it follows later grid changes.
 */
namespace QuareTix.PV.Main.Cluster
{
	using System;
    using System.Collections.Generic;
	using QuareTix.Common;
	using QuareTix.Common.UnitConversion;
    using QuareTix.PV.Contracts;
    using System.Windows.Forms;
    using System.Drawing.Text;
    using Infragistics.Win.UltraWinGrid;

	public class ClusterController
    {

        public Func<IProduct, bool> GetFilter(bool isActive)
        {
            Func<IProduct, bool> g = (p) =>
            {
                if (!isActive)
                {
                    return true;
                }
                else if (!(p is Contracts.Model.Products_PVInvBidirectional))
                    return true;
                
                Contracts.Model.Products_PVInvBidirectional inv = p as Contracts.Model.Products_PVInvBidirectional;

                return IsInverterSuitable(inv);

            };

            return g;

        }

        private bool IsInverterSuitable(Contracts.Model.Products_PVInvBidirectional inv)
        {
            // The grid configuration is read on every call, not captured when the filter is
            // created.
            var acConfig = ModelClass.Instance.ACNetz;

            // Every phase mode the grid has set must be supported by the inverter; for example, a
            // three-phase grid rejects an inverter whose Can3PhaseSystems is false.
            if ((inv.Can3PhaseSystems || !acConfig.IsDreiPhasig) && (inv.Can2PhaseSystems || !acConfig.IsZweiPhasig) && (inv.Can1PhaseSystems || !acConfig.IsEinPhasig))
            {
                // For a two-phase grid the rated voltage may equal the grid voltage or twice it;
                // for example, a 120 V grid accepts 120 V or 240 V inverters.
                if (acConfig.IsZweiPhasig && !(inv.AC_RatedVoltage == acConfig.NetzSpannung.Value || inv.AC_RatedVoltage == (acConfig.NetzSpannung.Value * 2)))
                {
                    return false;
                }
                // All other grids need an exact match of the doubles, so a 230 V grid rejects a
                // 230.5 V inverter.
                if (!acConfig.IsZweiPhasig && inv.AC_RatedVoltage != acConfig.NetzSpannung.Value)
                {
                    return false;
                }
                return true;
            }
            return false;
        }

        public Func<IProduct, bool> GetBatterieFilter(bool IsActive, ClusterModel selectedCluster)
        {
            Func<IProduct, bool> g = (p) =>
            {
                if (!IsActive)
                    return true;
                if (!(p is Contracts.Model.Products_PVBattery))
                    return true;
                

                Contracts.Model.Products_PVBattery battery = p as Contracts.Model.Products_PVBattery;

                return IsBatterySuitable(battery, selectedCluster);

            };

            return g;

        }

        private bool IsBatterySuitable(Contracts.Model.Products_PVBattery batt, ClusterModel Cluster)
        {

            // The inverter's battery input voltage is rounded to whole volts before the
            // divisibility test.
            int invEingangsspannung = Cluster.BattWechselrichter.Parameter.Batt_RatedInputVoltage.Round(0).ToInt();

            double Battspannung;
            // The battery's string voltage is the rated voltage times the number of cells in
            // series.
            Battspannung = Convert.ToDouble(batt.RatedVoltage) * Convert.ToDouble(batt.NumberOfCellsSerie);

            int BatteryVoltage;
            BatteryVoltage = Battspannung.Round(0).ToInt();

            // The battery fits when the inverter voltage is a whole multiple of it. For a 48 V
            // input, 3.2 V × 15 = 48 V and 24 V give remainder 0, but 36 V gives 12. A battery
            // that rounds to 0 V makes DivRem throw DivideByZeroException.
            Math.DivRem(invEingangsspannung, BatteryVoltage, out int modulus);

            bool output = modulus == 0;

            return output;

        }


        public Func<IProduct, bool> GetBatterieFilterForAllClusters(bool IsActive, List<Cluster> cluster)
        {
            Func<IProduct, bool> g = (p) =>
            {
                if (!IsActive)
                    return true;
                if (!(p is  Contracts.Model.Products_PVBattery))
                    return true;

                Contracts.Model.Products_PVBattery battery = p as Contracts.Model.Products_PVBattery;

                return IsBatterySuitableForAllClusters(battery, cluster);

            };

            return g;

        }

        /// <summary>
        /// The same voltage test runs against each cluster's inverter type. It returns false at the
        /// first mismatch, and it returns true for an empty list.
        /// </summary>
        private bool IsBatterySuitableForAllClusters(Contracts.Model.Products_PVBattery batt, List<Cluster> cluster)
        {
            foreach (Cluster c in cluster)
            {
                int invEingangsspannung = c.WRType.Batt_RatedInputVoltage.Round(0).ToInt();
                double Battspannung;
                Battspannung = Convert.ToDouble(batt.RatedVoltage) * Convert.ToDouble(batt.NumberOfCellsSerie);

                int BatteryVoltage;
                BatteryVoltage = Battspannung.Round(0).ToInt();

                Math.DivRem(invEingangsspannung, BatteryVoltage, out int modulus);

                if (modulus != 0)
                    return false;
            }
            
            return true;

        }
        
    }
}
