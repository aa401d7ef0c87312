/*
 * Describes a box with an id, a resource-key name and a maximum current. It can report the current
 * that all configured clusters already draw. That total is read from the global ModelClass cluster
 * configuration whenever it is asked for.
 */
using QuareTix.Common;
using QuareTix.PV.Main.Properties;
using System;
using System.Linq;
using System.Text;

namespace QuareTix.PV.Main.Cluster
{
    public class McBox

    {
        private Guid _id;
        private string _name;
        private double _maxCurrent;

        public McBox(Guid Id, string Name, double MaxCurrent)
        {
            this.Id= Id;
            _name = Name;
            this.MaxCurrent = MaxCurrent;
        }

        public Guid Id
        {
            get { return _id; }
            set { _id = value; }
        }

        public string Name
        {
            // _name is a resource key, and the text is looked up in the current resource culture
            // on every read. ResourceManager.GetString returns null for an unknown key.
            get { return Resources.ResourceManager.GetString(_name, Resources.Culture); }
        }

        public double MaxCurrent
        {
            get { return _maxCurrent; }
            set { _maxCurrent = value; }
        }

        public double existingCurrent
        {
            get
            {
                // Sums inverter count times AC_MaxGenCurrent over every cluster. For example, 3
                // inverters at 10 A plus 1 at 16 A give 46 A, and no clusters give 0.
                double existingCurrent = 0;
                for (int i = 0; i < ModelClass.Instance.Clusterkonfiguration.Clusters.Count(); i++)
                {
                    double MaximumCurrrent = ModelClass.Instance.Clusterkonfiguration.Clusters[i].BattWechselrichter.Parameter.AC_MaxGenCurrent;
                    existingCurrent = existingCurrent + ModelClass.Instance.Clusterkonfiguration.Clusters[i].AnzahlWR.Value * MaximumCurrrent;
                }
                return existingCurrent;
            }
        }


    }
}
