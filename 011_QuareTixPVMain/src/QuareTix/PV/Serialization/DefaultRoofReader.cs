using System.IO;
using System.Xml.Serialization;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// Gives the 2D roof of a new module area: the Roof2D file at the given path, or, for an empty
    /// or missing path, a plain 10 m x 6 m roof with 30 degree pitch facing the equator and no
    /// allocation fields.
    /// </summary>
    public class DefaultRoofReader
    {
        private readonly string path;

        public DefaultRoofReader(string path)
        {
            this.path = path;
        }

        public Roof2D GetDefaultUgg()
        {
            if (!string.IsNullOrEmpty(path) && File.Exists(path))
            {
                using (var reader = new StreamReader(path))
                    return new XmlSerializer(typeof(Roof2D)).Deserialize(reader) as Roof2D;
            }

            return new Roof2D
            {
                Roof = new Roof2DRoof
                {
                    RoofItem = new RoofItemType
                    {
                        Name = Resources.RS_Dachansicht,
                        Point = new[] { Point("0", "0"), Point("10", "0"), Point("10", "6"), Point("0", "6") }
                    }
                },
                Projektdaten = new Roof2DProjektdaten
                {
                    AnlagenArt = "0",
                    Azimut_Dach = "0",
                    DachNeigung = "30",
                    s_links = Resources.RS_GiebelseiteWest,
                    s_oben = Resources.RS_First,
                    s_rechts = Resources.RS_GiebelSeiteOst,
                    s_unten = Resources.RS_Traufe
                },
                RestrictedArea = new RoofItemType[0],
                AllocationField = new Roof2DAllocationField[0]
            };
        }

        private static PointType Point(string x, string y)
        {
            return new PointType { X = x, Y = y };
        }
    }
}
