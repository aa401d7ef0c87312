// 2D roof file of a module area (Roof2D).
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// XmlRoot keeps the root element named Roof2D regardless of the class name. The roof outline,
    /// restricted areas and allocation fields all reuse RoofItemType, so they share one element
    /// shape.
    /// </summary>
    [Serializable]
    [XmlRoot("Roof2D")]
    public class Roof2D
    {
        public Roof2DRoof Roof { get; set; }
        public Roof2DProjektdaten Projektdaten { get; set; }
        /// <summary>
        /// Written as a wrapper holding one RoofItemType element per restricted area. A null array
        /// leaves the element out.
        /// </summary>
        public RoofItemType[] RestrictedArea { get; set; }
        public Roof2DAllocationField[] AllocationField { get; set; }
        public Roof2DReferencePVModule ReferencePVModule { get; set; }
    }

    [Serializable]
    public class Roof2DRoof
    {
        public RoofItemType RoofItem { get; set; }
    }

    [Serializable]
    public class Roof2DProjektdaten
    {
        /// <summary>
        /// Angles, margins and the date are all kept as text. The serializer does no number or date
        /// check, so parsing and its culture are left to the code that reads these properties.
        /// </summary>
        public string AnlagenArt { get; set; }
        public string Azimut_Dach { get; set; }
        public string DachNeigung { get; set; }
        public string Datum { get; set; }
        public string HoehenWinkel { get; set; }
        public string ModulflaechenName { get; set; }
        public string s_links { get; set; }
        public string s_oben { get; set; }
        public string s_rechts { get; set; }
        public string s_unten { get; set; }
    }

    [Serializable]
    public class Roof2DReferencePVModule
    {
        /// <summary>
        /// The Guid is written in its standard text form. Text that is not a valid Guid makes
        /// Deserialize fail, and a missing element leaves the default value.
        /// </summary>
        public Guid ID { get; set; }
        public string AbstandModuleX { get; set; }
        public string AbstandModuleY { get; set; }
        public string Aufstaenderungswinkel { get; set; }
        public string Azimut { get; set; }
        public string Breitengrad { get; set; }
        public string Height { get; set; }
        /// <summary>
        /// Stored as text rather than bool, so it holds whatever string the file contains.
        /// </summary>
        public string IstNeuesPVModul { get; set; }
        public string Laengengrad { get; set; }
        public string Neigung { get; set; }
        public string OrientierungZumDach { get; set; }
        public string PVModuleDescription { get; set; }
        public string PV_Power { get; set; }
        public string Width { get; set; }
    }

    [Serializable]
    public class Roof2DAllocationField
    {
        public string AbstandModuleX { get; set; }
        public string AbstandModuleY { get; set; }
        public RoofItemType[] AllocationFieldItems { get; set; }
        /// <summary>
        /// A bool, so it is always written, and a missing element reads as false.
        /// </summary>
        public bool IsHorizontal { get; set; }
        public RoofItemType RoofItem { get; set; }
    }

    [Serializable]
    public class RoofItemType
    {
        public RoofItemTypeRandabstand[] Randabstand { get; set; }
        public string Name { get; set; }
        public PointType[] Point { get; set; }
    }

    [Serializable]
    public class RoofItemTypeRandabstand
    {
    }

    [Serializable]
    public class PointType
    {
        /// <summary>
        /// Coordinates are text. Each point is a PointType element with X and Y children inside the
        /// Point wrapper.
        /// </summary>
        public string X { get; set; }
        public string Y { get; set; }
    }
}
