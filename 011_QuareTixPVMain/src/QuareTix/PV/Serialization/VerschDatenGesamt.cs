// Shading scene file of the 3D view.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    [Serializable]
    public class VerschDatenGesamt
    {
        public VerschDatenGesamtSzene Szene { get; set; }
    }

    [Serializable]
    public class VerschDatenGesamtSzene
    {
        /// <summary>
        /// XmlElement on an array drops the wrapper. Each entry is written directly under Szene as
        /// a repeated ZeichenObjekt element, and all such elements are collected into this array
        /// when read.
        /// </summary>
        [XmlElement("ZeichenObjekt")]
        public ZeichenObjektType[] ZeichenObjekt { get; set; }
    }
}
