#pragma warning disable 1591

namespace QuareTix.PV.Serialization {
    using System.Xml.Serialization;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class VektorType {
        private string xField;
        
        private string yField;
        
        private string zField;
        
        /// <remarks/>
        public string x {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.xField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.xField = value;
            }
        }
        
        /// <remarks/>
        public string y {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.yField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.yField = value;
            }
        }
        
        /// <remarks/>
        public string z {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.zField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.zField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class AusrichtungType {
        
        private string neigungField;
        
        private string azimutField;
        
        private string flag_RollwinkelField;
        
        private VektorType normalenVektorField;
        
        /// <remarks/>
        public string Neigung {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.neigungField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.neigungField = value;
            }
        }
        
        /// <remarks/>
        public string Azimut {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.azimutField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.azimutField = value;
            }
        }
        
        /// <remarks/>
        public string Flag_Rollwinkel {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.flag_RollwinkelField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.flag_RollwinkelField = value;
            }
        }

        public VektorType NormalenVektor {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.normalenVektorField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.normalenVektorField = value;
            }
        }
    }
  
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class Modul_PVSOLType {
       
        private string modultyp_GUID_XMLField;
        
        private string gUID_XMLField;
        
        private AusrichtungType ausrichtungStatischField;
        
        private RandbedingungenTemperaturType randbedingungenTemperaturField;
        
        private string modulAnzahlField;

        private string flaechenBezeichnungField;
        
        /// <remarks/>
        public string Modultyp_GUID_XML {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.modultyp_GUID_XMLField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.modultyp_GUID_XMLField = value;
            }
        }
        
        /// <remarks/>
        public string GUID_XML {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.gUID_XMLField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.gUID_XMLField = value;
            }
        }

        public AusrichtungType AusrichtungStatisch {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.ausrichtungStatischField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.ausrichtungStatischField = value;
            }
        }

        public RandbedingungenTemperaturType RandbedingungenTemperatur {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.randbedingungenTemperaturField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.randbedingungenTemperaturField = value;
            }
        }
        
        /// <remarks/>
        public string ModulAnzahl {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.modulAnzahlField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.modulAnzahlField = value;
            }
        }

        /// <remarks/>
        public string FlaechenBezeichnung {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.flaechenBezeichnungField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.flaechenBezeichnungField = value;
            }
        }
    }
 
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class KabelverlusteGesamtAnlage {
        
        private string kabelVollstaendigField;
        
        private string aufgestVorhField;
        
        private string absoluteKabelVerlusteField;
        
        private string relativeKabelVerlusteField;
        
        /// <remarks/>
        public string KabelVollstaendig {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.kabelVollstaendigField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.kabelVollstaendigField = value;
            }
        }
        
        /// <remarks/>
        public string AufgestVorh {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.aufgestVorhField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.aufgestVorhField = value;
            }
        }
        
        /// <remarks/>
        public string AbsoluteKabelVerluste {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.absoluteKabelVerlusteField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.absoluteKabelVerlusteField = value;
            }
        }
        
        /// <remarks/>
        public string RelativeKabelVerluste {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.relativeKabelVerlusteField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.relativeKabelVerlusteField = value;
            }
        }
    }
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ModulType {
        
        private ModulTypeZugehoerigkeit zugehoerigkeitField;
        
        private ModulTypeAbschGrad abschGradField;
        
        /// <remarks/>
        public ModulTypeZugehoerigkeit Zugehoerigkeit {
            get {
                return this.zugehoerigkeitField;
            }
            set {
                this.zugehoerigkeitField = value;
            }
        }
        
        /// <remarks/>
        public ModulTypeAbschGrad AbschGrad {
            get {
                return this.abschGradField;
            }
            set {
                this.abschGradField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class ModulTypeZugehoerigkeit {
        
        private string gUID_ModulField;
        
        private string index_ReferenzModulField;
        
        /// <remarks/>
        public string GUID_Modul {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.gUID_ModulField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.gUID_ModulField = value;
            }
        }
        
        /// <remarks/>
        public string Index_ReferenzModul {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.index_ReferenzModulField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.index_ReferenzModulField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class ModulTypeAbschGrad {
        
        private string index_SchattenArrayField;
        
        /// <remarks/>
        public string Index_SchattenArray {
            get {
                return this.index_SchattenArrayField;
            }
            set {
                this.index_SchattenArrayField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class VerschaltungTypeTeilAnlageWechselRichter {
        
        private ElektrStrangType allgDatenField;
        
        private VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker[] mPP_TrackerField;
        
        /// <remarks/>
        public ElektrStrangType AllgDaten {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.allgDatenField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.allgDatenField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("MPP_Tracker")]
        public VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker[] MPP_Tracker {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.mPP_TrackerField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.mPP_TrackerField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class VerschaltungTypeTeilAnlageWechselRichterMPP_Tracker {
        
        private ElektrStrangType allgDatenField;
        
        private VerschaltungTypeTeilAnlageWechselRichterMPP_TrackerStrang[] strangField;
        /// <remarks/>
        public ElektrStrangType AllgDaten {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.allgDatenField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.allgDatenField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Strang")]
        public VerschaltungTypeTeilAnlageWechselRichterMPP_TrackerStrang[] Strang {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.strangField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.strangField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class VerschaltungTypeTeilAnlageWechselRichterMPP_TrackerStrang {
        
        private ElektrStrangType allgDatenField;
        
        private ModulType[] modulField;
        
        /// <remarks/>
        public ElektrStrangType AllgDaten {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.allgDatenField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.allgDatenField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Modul")]
        public ModulType[] Modul {
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            get {
                return this.modulField;
            }
            [System.Diagnostics.DebuggerStepThroughAttribute()]
            set {
                this.modulField = value;
            }
        }

    }
}
#pragma warning restore 1591
