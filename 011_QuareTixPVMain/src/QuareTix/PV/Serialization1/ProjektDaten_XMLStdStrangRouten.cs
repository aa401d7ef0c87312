namespace QuareTix.PV.Serialization1
{
    using System.Xml.Serialization;

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class ProjektDaten_XMLStdStrangRouten {
        
        private StdStrangRouteType reihenField;
        
        private ProjektDaten_XMLStdStrangRoutenAufgestaenderte_Anlagen aufgestaenderte_AnlagenField;
        
        private ProjektDaten_XMLStdStrangRoutenNichtAufgestaenderte_Anlagen nichtAufgestaenderte_AnlagenField;
        
        public StdStrangRouteType Reihen {
            get {
                return this.reihenField;
            }
            set {
                this.reihenField = value;
            }
        }
        
        public ProjektDaten_XMLStdStrangRoutenAufgestaenderte_Anlagen Aufgestaenderte_Anlagen {
            get {
                return this.aufgestaenderte_AnlagenField;
            }
            set {
                this.aufgestaenderte_AnlagenField = value;
            }
        }
        
        public ProjektDaten_XMLStdStrangRoutenNichtAufgestaenderte_Anlagen NichtAufgestaenderte_Anlagen {
            get {
                return this.nichtAufgestaenderte_AnlagenField;
            }
            set {
                this.nichtAufgestaenderte_AnlagenField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class ProjektDaten_XMLStdStrangRoutenAufgestaenderte_Anlagen {
        
        private StdStrangRouteType tAField;
        
        private StdStrangRouteType wRField;
        
        private StdStrangRouteType mPPField;
        
        private StdStrangRouteType sTRField;
        
        public StdStrangRouteType TA {
            get {
                return this.tAField;
            }
            set {
                this.tAField = value;
            }
        }
        
        public StdStrangRouteType WR {
            get {
                return this.wRField;
            }
            set {
                this.wRField = value;
            }
        }
        
        public StdStrangRouteType MPP {
            get {
                return this.mPPField;
            }
            set {
                this.mPPField = value;
            }
        }
        
        public StdStrangRouteType STR {
            get {
                return this.sTRField;
            }
            set {
                this.sTRField = value;
            }
        }
    }

    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public class ProjektDaten_XMLStdStrangRoutenNichtAufgestaenderte_Anlagen {
        
        private StdStrangRouteType tAField;
        
        private StdStrangRouteType wRField;
        
        private StdStrangRouteType mPPField;
        
        private StdStrangRouteType sTRField;
        
        public StdStrangRouteType TA {
            get {
                return this.tAField;
            }
            set {
                this.tAField = value;
            }
        }
        
        public StdStrangRouteType WR {
            get {
                return this.wRField;
            }
            set {
                this.wRField = value;
            }
        }
        
        public StdStrangRouteType MPP {
            get {
                return this.mPPField;
            }
            set {
                this.mPPField = value;
            }
        }
        
        public StdStrangRouteType STR {
            get {
                return this.sTRField;
            }
            set {
                this.sTRField = value;
            }
        }
    }
}
