// Value element of the project file: the value as invariant-culture text. The text of an empty
// element is the empty string, also where the serializer leaves the member unset.
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    [Serializable]
    public class WerteType
    {
        private string value;

        [XmlText]
        public string Value
        {
            get { return value ?? string.Empty; }
            set { this.value = value; }
        }
    }
}
