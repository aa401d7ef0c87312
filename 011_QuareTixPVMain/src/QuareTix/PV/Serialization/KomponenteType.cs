// Component (costs, lifetime) of the off-grid file.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    [Serializable]
    public class KomponenteType
    {
        public string Komponente { get; set; }
        public string Id { get; set; }
        public string Kosten { get; set; }
        public string Lebensdauer { get; set; }
    }
}
