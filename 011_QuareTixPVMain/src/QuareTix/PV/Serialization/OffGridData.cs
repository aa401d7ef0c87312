// Off-grid file of a project (OffGridData).
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// XmlRoot fixes the document element name as OffGridData; each of the five sections is a child
    /// element named after its property, and a missing element leaves that property null.
    /// </summary>
    [Serializable]
    [XmlRoot("OffGridData")]
    public class OffGridData
    {
        public OffGridDataPVGenerator PVGenerator { get; set; }
        public OffGridDataVerbrauch Verbrauch { get; set; }
        public OffGridDataClustersData ClustersData { get; set; }
        public OffGridDataZusatzgeneratorData ZusatzgeneratorData { get; set; }
        public OffGridDataWirtschaftlichkeitOffGrid WirtschaftlichkeitOffGrid { get; set; }
    }

    [Serializable]
    public class OffGridDataPVGenerator
    {
        public string Auslegungszeitraum { get; set; }
    }

    [Serializable]
    public class OffGridDataVerbrauch
    {
        public string Lastabwurf { get; set; }
        public string LeistungEingebenStattBerechnen { get; set; }
        public string LeistungEingabe { get; set; }
        /// <summary>
        /// Prio1 and Prio2 share the PrioData type, so both elements have the same child layout.
        /// </summary>
        public PrioData Prio1 { get; set; }
        public PrioData Prio2 { get; set; }
    }

    [Serializable]
    public class OffGridDataClustersData
    {
        public OffGridDataClustersDataMCBox MCBox { get; set; }
        public string Autonomiezeit { get; set; }
        public string Auslegungsfenster { get; set; }
        /// <summary>
        /// With no XmlArray attributes, the array is written as a Cluster element that wraps one
        /// ClusterType element per entry; an empty array gives an empty Cluster element.
        /// </summary>
        public ClusterType[] Cluster { get; set; }
    }

    [Serializable]
    public class OffGridDataClustersDataMCBox
    {
        public string ID { get; set; }
        public string Name { get; set; }
        public string MaxCurrent { get; set; }
    }

    [Serializable]
    public class OffGridDataZusatzgeneratorData
    {
        public string GeneratorId { get; set; }
        public string Generatorstrom { get; set; }
        /// <summary>
        /// Unlike the text fields, this bool is parsed by XmlSerializer, which accepts only true,
        /// false, 1 or 0; an absent element leaves it false.
        /// </summary>
        public bool GeneratorBetrieb { get; set; }
        public PrioData SOCStart { get; set; }
    }

    [Serializable]
    public class OffGridDataWirtschaftlichkeitOffGrid
    {
        public string Kapitalzins { get; set; }
        public string Preissteigerung { get; set; }
        public string Arbeitskosten { get; set; }
        public string Brennstoffkosten { get; set; }
        public string Betrachtungszeitraum { get; set; }
        public string Kabelkosten { get; set; }
        public string SonstigeKosten { get; set; }
        /// <summary>
        /// Written like Cluster: a Komponente wrapper with one KomponenteType child per entry.
        /// </summary>
        public KomponenteType[] Komponente { get; set; }
    }
}
