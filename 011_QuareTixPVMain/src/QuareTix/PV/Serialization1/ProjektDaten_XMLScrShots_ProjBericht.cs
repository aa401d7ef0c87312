namespace QuareTix.PV.Serialization1
{
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class ProjektDaten_XMLScrShots_ProjBericht {
        
        private ScreenShotType[] nicht_ZugeodnField;
        private ScreenShotType[] schattenUmgebungField;
        private ScreenShotType[] modulBelegungField;
        private ScreenShotType[] modulVerschaltungField;
        private ScreenShotType[] hfgkVerteilungField;
        private ScreenShotType[] kabelPlanField;
        private object itemField;
        
        [System.Xml.Serialization.XmlElementAttribute("Nicht_Zugeodn")]
        public ScreenShotType[] Nicht_Zugeodn {
            get {
                return this.nicht_ZugeodnField;
            }
            set {
                this.nicht_ZugeodnField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("SchattenUmgebung")]
        public ScreenShotType[] SchattenUmgebung {
            get {
                return this.schattenUmgebungField;
            }
            set {
                this.schattenUmgebungField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ModulBelegung")]
        public ScreenShotType[] ModulBelegung {
            get {
                return this.modulBelegungField;
            }
            set {
                this.modulBelegungField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("ModulVerschaltung")]
        public ScreenShotType[] ModulVerschaltung {
            get {
                return this.modulVerschaltungField;
            }
            set {
                this.modulVerschaltungField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("HfgkVerteilung")]
        public ScreenShotType[] HfgkVerteilung {
            get {
                return this.hfgkVerteilungField;
            }
            set {
                this.hfgkVerteilungField = value;
            }
        }
        
        [System.Xml.Serialization.XmlElementAttribute("KabelPlan")]
        public ScreenShotType[] KabelPlan {
            get {
                return this.kabelPlanField;
            }
            set {
                this.kabelPlanField = value;
            }
        }
        
        public object Item {
            get {
                return this.itemField;
            }
            set {
                this.itemField = value;
            }
        }
    }
}
