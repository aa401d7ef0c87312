// Drawing objects of the 3D scene file.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    [Serializable]
    public class ZeichenObjektType
    {
        /// <summary>
        /// Every drawing object splits into common data and type-specific data. Either may be
        /// absent and then reads back null.
        /// </summary>
        public StandardDatenType StandardDaten { get; set; }
        public ZeichenObjektTypeSpezifDaten SpezifDaten { get; set; }
    }

    [Serializable]
    public class StandardDatenType
    {
        public string Bezeichnung { get; set; }
        /// <summary>
        /// The element is named Item after the property, not Vektor2DType, and holds X and Y text
        /// children.
        /// </summary>
        public Vektor2DType Item { get; set; }
        public ZweifacheSkalierungType ZweifacheSkalierung { get; set; }
    }

    [Serializable]
    public class Vektor2DType
    {
        public string X { get; set; }
        public string Y { get; set; }
    }

    [Serializable]
    public class ZweifacheSkalierungType
    {
        /// <summary>
        /// Two dimension sets, each with width, depth and height as text.
        /// </summary>
        public AbmessungenType Ebene1 { get; set; }
        public AbmessungenType Ebene2 { get; set; }
    }

    [Serializable]
    public class AbmessungenType
    {
        public string BreiteR { get; set; }
        public string TiefeR { get; set; }
        public string Hoehe { get; set; }
    }

    [Serializable]
    public class AbstandTypeEinf
    {
    }

    [Serializable]
    public class HorizontType
    {
        /// <summary>
        /// XmlElement without a wrapper collects HorDat and Liste_HoGradAufAzm elements into
        /// separate arrays of the same item type. When written, all HorDat entries come before all
        /// Liste_HoGradAufAzm entries, so any interleaving in a file is not kept.
        /// </summary>
        [XmlElement("HorDat")]
        public Liste_HoGradAufAzmType[] HorDat { get; set; }
        [XmlElement("Liste_HoGradAufAzm")]
        public Liste_HoGradAufAzmType[] Liste_HoGradAufAzm { get; set; }
    }

    [Serializable]
    public class Liste_HoGradAufAzmType
    {
        /// <summary>
        /// The value is text and is not checked to be a number.
        /// </summary>
        public string HoGrad { get; set; }
    }

    [Serializable]
    public class ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektModul
    {
        /// <summary>
        /// Module data is kept entirely as text, including counts, power, voltage and current.
        /// Parsing is left to the code that reads it.
        /// </summary>
        public string AnzZellen { get; set; }
        public string ZellArt { get; set; }
        public string Modultyp_GUID_XML { get; set; }
        public string Einbau { get; set; }
        public string RahmenBreite { get; set; }
        public string NennLeistung { get; set; }
        public string MppSpannung { get; set; }
        public string MppStrom { get; set; }
        public string Hersteller { get; set; }
        public string Gewicht { get; set; }
    }

    [Serializable]
    public class ZeichenObjektTypeSpezifDatenGaube
    {
    }

    [Serializable]
    public class ZeichenObjektTypeSpezifDatenModulFormation
    {
    }

    [Serializable]
    public class ZeichenObjektTypeSpezifDatenDachGeschoss
    {
    }

    [Serializable]
    public class ParabolantenneType
    {
    }

    [Serializable]
    public class Hfgk_XMLType
    {
    }

    [Serializable]
    public class ModulGruppeType
    {
    }

    [Serializable]
    public class ModulReiheType
    {
    }
}
