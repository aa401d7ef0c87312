namespace QuareTix.PV.Serialization1
{
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class ProjektDaten_XMLAbschattung {
        
        private string directAbschVorhandenField;
        
        private string horizontVorhandenField;
        
        private string simDurchgefuehrtField;
        
        public string DirektAbschVorhanden {
            get {
                return this.directAbschVorhandenField;
            }
            set {
                this.directAbschVorhandenField = value;
            }
        }
        
        public string HorizontVorhanden {
            get {
                return this.horizontVorhandenField;
            }
            set {
                this.horizontVorhandenField = value;
            }
        }
        
        public string SimDurchgefuehrt {
            get {
                return this.simDurchgefuehrtField;
            }
            set {
                this.simDurchgefuehrtField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class ProjektDaten_XMLEinheiten {
        
        private string einheitenSystemField;
        
        public string EinheitenSystem {
            get {
                return this.einheitenSystemField;
            }
            set {
                this.einheitenSystemField = value;
            }
        }
    }
}
