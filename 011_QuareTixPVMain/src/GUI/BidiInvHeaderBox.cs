using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using QuareTix.Common.Forms;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// Header row of one cluster configuration in the configuration list: the configuration's total
    /// power, autonomy time, number of clusters and total battery energy, each at the place of the
    /// list's caption that names it. Without a battery (inverter step) autonomy time and battery
    /// energy stay empty.
    /// </summary>
    public class BidiInvHeaderBox : UserControl
    {
        private EventHandler clickEvent;
        private EventHandler doubleClickEvent;

        /// <param name="captions">the list's captions of total power, autonomy time, number of clusters
        /// and total battery energy, in this order and in one parent, whose size the box takes</param>
        public BidiInvHeaderBox(List<Cluster.Cluster> clusters, params Control[] captions)
        {
            // The configuration with each row's clusters, built as ClustersPresenter.LeaveDialog builds them; its totals give the values.
            var konfiguration = new ClusterkonfigurationModel { Clusters = new List<ClusterModel>() };
            foreach (var row in clusters)
            {
                var cluster = new ClusterModel { AnzahlBattReihe = row.Battnumber_Serie };
                cluster.AnzahlWR.Value = row.AnzahlWR;
                cluster.BattWechselrichter.Parameter = row.WRType;
                if (row.BattType != null)
                {
                    cluster.Batterie.BatterieDBParameter = row.BattType;
                    cluster.AnzahlBatt.Value = row.Battnumber_Parallel * row.Battnumber_Serie;
                }
                konfiguration.Clusters.AddRange(Enumerable.Repeat(cluster, row.Haeufigkeit));
            }
            var battery = clusters.Any(c => c.BattType != null);
            var energie = battery ? konfiguration.GesamtBatterieenergieKwh : 0;
            var values = new[]
            {
                string.Format("{0} kW", konfiguration.GesamtLeistungEineNachkommastelle),
                battery ? string.Format("{0} {1}", ModelClass.Instance.VerbrauchData.IstAutonomiezeit(energie), Resources.RS_Tage) : "",
                konfiguration.Clusters.Count.ToString(),
                battery ? string.Format("{0} {1}", energie, Resources.RS_kWh) : ""
            };
            for (int i = 0; i < values.Length; i++)
                Controls.Add(new Label { Text = values[i], Location = captions[i].Location, AutoSize = true });
            Size = captions[0].Parent.Size;
            GuiConfig.Instance.ConfigureControls(this);
        }

        public EventHandler ClickEvent
        {
            get { return clickEvent; }
            set
            {
                Click += value;
                foreach (Control label in Controls) label.Click += value;
                clickEvent = value;
            }
        }

        public EventHandler DoubleClickEvent
        {
            get { return doubleClickEvent; }
            set
            {
                DoubleClick += value;
                foreach (Control label in Controls) label.DoubleClick += value;
                doubleClickEvent = value;
            }
        }
    }
}
