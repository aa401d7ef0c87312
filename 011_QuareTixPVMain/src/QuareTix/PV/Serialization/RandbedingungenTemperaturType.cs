/*
 * Store two values as text with default strings, for XmlSerializer to read and write.
 */
namespace QuareTix.PV.Serialization
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Xml.Serialization;

    [Serializable, GeneratedCode("xsd", "2.0.50727.3038"), DesignerCategory("code"), DebuggerStepThrough]
    public class RandbedingungenTemperaturType
    {
        private string anlagenHoeheField;
        private string hinterlueftungField;

        /// <summary>
        /// The serializer calls this constructor before reading, so an element missing from the XML
        /// keeps its default: Hinterlueftung "0" and AnlagenHoehe "5". Both are unchecked text.
        /// </summary>
        public RandbedingungenTemperaturType()
        {
            this.hinterlueftungField = "0";
            this.anlagenHoeheField = "5";
        }

        public string AnlagenHoehe
        {
            get
            {
                return this.anlagenHoeheField;
            }
            set
            {
                this.anlagenHoeheField = value;
            }
        }

        public string Hinterlueftung
        {
            get
            {
                return this.hinterlueftungField;
            }
            set
            {
                this.hinterlueftungField = value;
            }
        }
    }
}
