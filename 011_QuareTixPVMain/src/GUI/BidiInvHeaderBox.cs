using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace QuareTix.PV.Main.GUI
{
    /// <summary>
    /// One cluster configuration in the configuration list: a wiring box per cluster, stacked
    /// from the top; clicks on any of them go to the list's handlers.
    /// </summary>
    public class BidiInvHeaderBox : UserControl
    {
        private readonly List<BidiInvClusterWiring> boxes = new List<BidiInvClusterWiring>();
        private EventHandler clickEvent;
        private EventHandler doubleClickEvent;

        public BidiInvHeaderBox(List<QuareTix.PV.Main.Cluster.Cluster> clusters)
        {
            var top = 0;
            foreach (var cluster in clusters)
            {
                var box = new BidiInvClusterWiring(cluster) { Left = 0, Top = top };
                Controls.Add(box);
                boxes.Add(box);
                top += box.Height;
            }
            Height = top;
            Width = boxes.Count > 0 ? boxes[0].Width : Width;
        }

        public EventHandler ClickEvent
        {
            get { return clickEvent; }
            set
            {
                Click += value;
                boxes.ForEach(b => b.VSClickEvent = value);
                clickEvent = value;
            }
        }

        public EventHandler DoubleClickEvent
        {
            get { return doubleClickEvent; }
            set
            {
                DoubleClick += value;
                boxes.ForEach(b => b.DoubleClickEvent = value);
                doubleClickEvent = value;
            }
        }
    }
}
