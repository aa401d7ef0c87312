// Root element name of a product record of the 2.0 database format (Load: typeof(ODSFormat20).Name).
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    [Serializable]
    public class ODSFormat20
    {
    }
}
