using System.Xml;
using ConsumptionProfiles;

namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// The consumption values of a consumer definition (the file the consumer dialog writes), under
    /// the name the project loader calls: read by ConsumptionXmlProfileReader.
    /// </summary>
    internal class XmlVerbrauchserfassung
    {
        public double[] GetVerbrauchserfassungFromXML(XmlDocument plant)
        {
            return new ConsumptionXmlProfileReader().ReadProfile(plant);
        }
    }
}
