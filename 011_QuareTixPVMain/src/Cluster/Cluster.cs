/*
 * Holds the settings of one battery cluster: how many inverters of which type it has, how many
 * batteries sit in series and in parallel, the battery type, a usage percentage and how many
 * identical clusters exist. The object is a plain property bag that callers fill through the
 * constructor or the setters.
 */
namespace QuareTix.PV.Main.Cluster
{
	using System.Windows.Forms;
	using QuareTix.Common;
	using QuareTix.Common.Forms;
	using QuareTix.Common.UnitConversion;
	using QuareTix.PV.Contracts;

	public class Cluster

    {
        public double BatterieCapacity { get; set; }
        public int AnzahlWR { get; set; }
        public ViewModels.BatterieInvDb2Calc WRType { get; set; }
        public int Battnumber_Serie { get; set; }
        public int Battnumber_Parallel { get; set; }
        public ViewModels.BatterieDb2Calc BattType { get; set; }
        public double PercentigeUse { get; set; }
        public int Haeufigkeit { get; set; }

        /// <summary>
        /// Each argument is copied into the property of matching meaning; WRnumber goes to AnzahlWR
        /// and NumberSameClusters to Haeufigkeit. BatterieCapacity is not set here, so it stays 0
        /// until assigned.
        /// </summary>
        public Cluster(int WRnumber, ViewModels.BatterieInvDb2Calc WRType, int Battnumber_Serie, int Battnumber_Parallel, ViewModels.BatterieDb2Calc BattType, double PercentigeUse, int NumberSameClusters)
		{
            AnzahlWR = WRnumber;
            this.WRType = WRType;
            this.Battnumber_Serie = Battnumber_Serie;
            this.Battnumber_Parallel = Battnumber_Parallel;
            this.BattType = BattType;
            this.PercentigeUse = PercentigeUse;
            Haeufigkeit = NumberSameClusters;
        }
    }
}
