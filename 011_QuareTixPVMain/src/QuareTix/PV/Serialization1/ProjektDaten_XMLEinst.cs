// Settings of the 3D project data file.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization1
{
    /// <summary>
    /// Site name and coordinates are text, so the serializer does not check that they are numbers
    /// or within range.
    /// </summary>
    [Serializable]
    public class ProjektDaten_XMLProj_DatenAllgStandort
    {
        public string Name { get; set; }
        public string BreitenGrad { get; set; }
        public string LaengenGrad { get; set; }
    }

    [Serializable]
    public class ProjektDaten_XMLEinst_FarbSkala
    {
    }

    [Serializable]
    public class ProjektDaten_XMLEinst_Texturen
    {
    }

    [Serializable]
    public class ProjektDaten_XMLEinst_ModulAbst
    {
    }

    [Serializable]
    public class TextureType
    {
    }

    [Serializable]
    public class TexturenSatzType
    {
    }

    [Serializable]
    public class ScreenShotType
    {
        /// <summary>
        /// File name and caption are stored as text only. The serializer does not check that the
        /// file exists.
        /// </summary>
        public string DateiName { get; set; }
        public string Bezeichnung { get; set; }
    }

    [Serializable]
    public class StdStrangRouteType
    {
    }
}
