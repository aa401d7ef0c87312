using System;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Common;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Main.Cluster
{
    public class ClusterkonfigurationModel
    {
        public List<ClusterModel> Clusters { get; set; }

        public List<McBox> McBoxes { get; set; }

        /// <summary>
        /// Ohne MC-Box
        /// </summary>
        public static readonly Guid OhneMcBox = new Guid("68698E17-D100-4F1B-8DFA-728814D0BA08");

        /// <summary>
        /// 6 Kanal MC-Box
        /// </summary>
        public static readonly Guid McBox6 = new Guid("68698E17-D100-4F1B-8DFA-728814D0BA09");

        /// <summary>
        /// 12 Kanal MC-Box
        /// </summary>
        public static readonly Guid McBox12 = new Guid("68698E17-D100-4F1B-8DFA-728814D0BA10");

        /// <summary>
        /// 36 Kanal MC-Box
        /// </summary>
        public static readonly Guid McBox36 = new Guid("68698E17-D100-4F1B-8DFA-728814D0BA11");

        public ClusterkonfigurationModel()
        {
            McBoxes = new List<McBox>()
                      {
                          new McBox(OhneMcBox, "ohne MC-Box", 0.0),
                          new McBox(McBox6, "6 Kanal MC-Box", 336.0),
                          new McBox(McBox12, "12 Kanal MC-Box", 672.0),
                          new McBox(McBox36, "36 Kanal MC-Box", 1500.0)
                      };
            // Index 0 is the "ohne MC-Box" entry, so a new configuration starts without a combiner
            // box. That makes MaxCurrent fall back to the summed inverter currents.
            SelectedMcBox = McBoxes[0];
            SollAutonomieZeit = ValueForGUIFactory.GenerateValueForGUI<double>(GUIValueIds.AutonomieZeitVorgabe);
            Auslegungsfenster = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.Auslegungsfenster);
            // Starts with one default cluster, so the totals below never run over an empty list on
            // a fresh model.
            Clusters = new List<ClusterModel>() {new ClusterModel()};
        }

        /// <summary>
        /// Gesamtkapazität der Batterie in kWh von allen Clustern.
        /// </summary>
        public double GesamtBatterieenergieKwh
        {
            get
            {
                // Sums cluster capacities and then rounds the total to 2 decimals. Per-cluster
                // rounding differences are not carried into the total.
                double result = 0;
                for (int i = 0; i < Clusters.Count(); i++)
                {
                    result = result + this.Clusters[i].BattKapKWh;
                }
                return result.Round(2);
            }
        }

        /// <summary>
        /// Gesamtkapazität der Batterie in Ah von allen Clustern.
        /// </summary>
        public double GesamtBatterieenergieAh
        {
            get
            {
                double result = 0;
                for (int i = 0; i < Clusters.Count(); i++)
                {
                    result = result + this.Clusters[i].BattKapAh;
                }
                return result.Round(2);
            }
        }

        /// <summary>
        /// Alle angewählten Batterien. (nur die Parameter die für die Berechnung relevant sind)
        /// </summary>
        public List<BatterieDb2Calc> AllBatteries
        {
            get
            {
                List<BatterieDb2Calc> result = new List<BatterieDb2Calc>();
                foreach (ClusterModel anCluster in Clusters)
                {
                    // Removes duplicates by battery ID, so several clusters with the same battery
                    // yield one entry. The first occurrence is kept and cluster order is
                    // preserved.
                    if (result.Any(anInv => anInv.ID == anCluster.Batterie.BatterieDBParameter.ID))
                    {
                        continue;
                    }
                    result.Add(anCluster.Batterie.BatterieDBParameter);
                }
                return result;
            }
        }

        /// <summary>
        /// Alle angewählten Batteriewechselrichter. (nur die Parameter die für die Berechnung relevant sind)
        /// </summary>
        public List<BatterieInvDb2Calc> AllBatterieInverters
        {
            get
            {
                List<BatterieInvDb2Calc> result = new List<BatterieInvDb2Calc>();
                foreach (ClusterModel anCluster in Clusters)
                {
                    // Removes duplicates by inverter parameter ID, in the same way as for
                    // batteries. The first cluster using an inverter decides its position in the
                    // list.
                    if (result.Any(anInv => anInv.ID == anCluster.BattWechselrichter.Parameter.ID))
                    {
                        continue;
                    }
                    result.Add(anCluster.BattWechselrichter.Parameter);
                }
                return result;
            }
        }


        /// <summary>
        /// Der maximale Ausgangsstrom nach der MC-Box.
        /// </summary>
        public double MaxCurrent
        {
            get
            {
                // Without a combiner box the limit is the sum over clusters of each inverter's
                // maximum generator current times its inverter count. With a box, the box's own
                // rating is used and the clusters are ignored.
                return SelectedMcBox.Id == OhneMcBox ? Clusters.Sum(a => a.BattWechselrichter.Parameter.AC_MaxGenCurrent*a.AnzahlWR.Value) : SelectedMcBox.MaxCurrent;
            }
        }

        /// <summary>
        /// Gesamtleistung der Cluster, eingeschränkt durch den Maxcurrent nach der MC-Box.
        /// </summary>
        public double GesamtLeistungEineNachkommastelle
        {
            get
            {
                return GesamtLeistung.Round(1);
            }
        }

        /// <summary>
        /// Gesamtleistung der Cluster, eingeschränkt durch den Maxcurrent nach der MC-Box.
        /// </summary>
        public double GesamtLeistung
        {
            get
            {
                double result = 0;
                // Plain sum of the cluster powers without rounding. Use
                // GesamtLeistungEineNachkommastelle for the one-decimal display value.
                for (int i = 0; i < Clusters.Count(); i++)
                {
                    result += Clusters[i].GetClusterleistung;
                }
                return result;
            }
        }

        public ValueForGui<double> SollAutonomieZeit { get; set; }

        public ValueForGui<int> Auslegungsfenster { get; set; }

        /// <summary>
        /// Derzeit angewählte MC-Box.
        /// </summary>
        public McBox SelectedMcBox { get; set; }
    }
}
