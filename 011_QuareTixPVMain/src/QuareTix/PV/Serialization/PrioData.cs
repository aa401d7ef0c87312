// Priority (load shedding) settings of the off-grid file.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// Without XmlRoot, a PrioData serialized as a document gets a root element named after the
    /// class. Every threshold and time is kept as text, and only LastStart is typed.
    /// </summary>
    [Serializable]
    public class PrioData
    {
        public string Time1 { get; set; }
        public string Time2 { get; set; }
        public string SOC1 { get; set; }
        public string SOC2 { get; set; }
        public string SOC3 { get; set; }
        public string SOC4 { get; set; }
        public string StartLastSchwelle { get; set; }
        public string StoppLastSchwelle { get; set; }
        public bool LastStart { get; set; }
    }
}
