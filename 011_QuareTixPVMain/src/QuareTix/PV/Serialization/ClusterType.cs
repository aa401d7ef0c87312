// Cluster of the off-grid file.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// Each property is public with a getter and setter, so XmlSerializer writes it as a child
    /// element named after the property; a property left null is omitted from the written XML.
    /// </summary>
    [Serializable]
    public class ClusterType
    {
        public string ClusterName { get; set; }
        /// <summary>
        /// Counts are kept as strings, so reading the file parses no numbers and the text stays
        /// exactly as it appears in the file.
        /// </summary>
        public string AnzahlWR { get; set; }
        public string AnzahlBatt { get; set; }
        public string AnzahlBattReihe { get; set; }
        /// <summary>
        /// These two nested objects become nested elements named Batterie and
        /// Batteriewechselrichter, holding the fields of the two classes below.
        /// </summary>
        public ClusterTypeBatterie Batterie { get; set; }
        public ClusterTypeBatteriewechselrichter Batteriewechselrichter { get; set; }
    }

    [Serializable]
    public class ClusterTypeBatterie
    {
        public string BatterieId { get; set; }
        public string TLade1 { get; set; }
        public string TLade2 { get; set; }
        public string TLade3 { get; set; }
        public string ULade1 { get; set; }
        public string ULade2 { get; set; }
        public string ULade3 { get; set; }
        public string ULadeFloat { get; set; }
        public string Zyklus2 { get; set; }
        public string Zyklus3 { get; set; }
        public string ILadeMaxProzent { get; set; }
        public string CalculateLadeMax { get; set; }
        public string UseStandardLoadValues { get; set; }
    }

    [Serializable]
    public class ClusterTypeBatteriewechselrichter
    {
        public string BatterieInvId { get; set; }
        public string SOCStufe1 { get; set; }
        public string SOCStufe2 { get; set; }
        public string SOCStufe3 { get; set; }
        public string Time1Stufe1 { get; set; }
        public string Time2Stufe1 { get; set; }
        public string Time1Stufe2 { get; set; }
        public string Time2Stufe2 { get; set; }
    }
}
