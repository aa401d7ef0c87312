#pragma warning disable 1591

namespace QuareTix.PV.Serialization1 {
    using System.Xml.Serialization;
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    [System.Xml.Serialization.XmlRootAttribute(Namespace="", IsNullable=false)]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    public partial class ProjektDaten_XML {
        
        private string versionsNrField;
        
        private string indentifikationField;
        
        private ProjektDaten_XMLProj_DatenAllg proj_DatenAllgField;
        
        private ProjektDaten_XMLEinst_FarbSkala einst_FarbSkalaField;
        
        private ProjektDaten_XMLEinst_Texturen einst_TexturenField;
        
        private ProjektDaten_XMLEinst_ModulAbst einst_ModulAbstField;
        
        private ScreenShotType scrShot_UbersichtField;
        
        private ScreenShotType[] scrShots_PremiumField;
        
        private ProjektDaten_XMLScrShots_ProjBericht scrShots_ProjBerichtField;
        
        private TextureType[] texturenField;

        private TexturenSatzType[] texturenSaetzeField;

        private ProjektDaten_XMLStdStrangRouten stdStrangRoutenField;
        
        private ProjektDaten_XMLAbschattung abschattungField;
        
        private ProjektDaten_XMLEinheiten einheitenField;
        
        /// <remarks/>
        public string VersionsNr {
            get {
                return this.versionsNrField;
            }
            set {
                this.versionsNrField = value;
            }
        }
        
        /// <remarks/>
        public string Indentifikation {
            get {
                return this.indentifikationField;
            }
            set {
                this.indentifikationField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLProj_DatenAllg Proj_DatenAllg {
            get {
                return this.proj_DatenAllgField;
            }
            set {
                this.proj_DatenAllgField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLEinst_FarbSkala Einst_FarbSkala {
            get {
                return this.einst_FarbSkalaField;
            }
            set {
                this.einst_FarbSkalaField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLEinst_Texturen Einst_Texturen {
            get {
                return this.einst_TexturenField;
            }
            set {
                this.einst_TexturenField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLEinst_ModulAbst Einst_ModulAbst {
            get {
                return this.einst_ModulAbstField;
            }
            set {
                this.einst_ModulAbstField = value;
            }
        }
        
        /// <remarks/>
        public ScreenShotType ScrShot_Ubersicht {
            get {
                return this.scrShot_UbersichtField;
            }
            set {
                this.scrShot_UbersichtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("ScrShots_Premium")]
        public ScreenShotType[] ScrShots_Premium {
            get {
                return this.scrShots_PremiumField;
            }
            set {
                this.scrShots_PremiumField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLScrShots_ProjBericht ScrShots_ProjBericht {
            get {
                return this.scrShots_ProjBerichtField;
            }
            set {
                this.scrShots_ProjBerichtField = value;
            }
        }
        
        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("Texturen")]
        public TextureType[] Texturen {
            get {
                return this.texturenField;
            }
            set {
                this.texturenField = value;
            }
        }

        /// <remarks/>
        [System.Xml.Serialization.XmlElementAttribute("TexturenSaetze")]
        public TexturenSatzType[] TexturenSaetze {
            get {
                return this.texturenSaetzeField;
            }
            set {
                this.texturenSaetzeField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLStdStrangRouten StdStrangRouten {
            get {
                return this.stdStrangRoutenField;
            }
            set {
                this.stdStrangRoutenField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLAbschattung Abschattung {
            get {
                return this.abschattungField;
            }
            set {
                this.abschattungField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLEinheiten Einheiten {
            get {
                return this.einheitenField;
            }
            set {
                this.einheitenField = value;
            }
        }
    }
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.3038")]
    [System.SerializableAttribute()]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Xml.Serialization.XmlTypeAttribute(AnonymousType=true)]
    public partial class ProjektDaten_XMLProj_DatenAllg {
        
        private string proj_BezeichnungField;
        
        private string proj_NrField;
        
        private string varianten_BezeichnungField;
        
        private ProjektDaten_XMLProj_DatenAllgStandort standortField;
        
        private string anzPVModuleGesamtField;
        
        private string anzPVModuleUnverschaltetField;
        
        private string anzBelegterFlaechenField;
        /// <remarks/>
        public string Proj_Bezeichnung {
            get {
                return this.proj_BezeichnungField;
            }
            set {
                this.proj_BezeichnungField = value;
            }
        }
        
        /// <remarks/>
        public string Proj_Nr {
            get {
                return this.proj_NrField;
            }
            set {
                this.proj_NrField = value;
            }
        }
        
        /// <remarks/>
        public string Varianten_Bezeichnung {
            get {
                return this.varianten_BezeichnungField;
            }
            set {
                this.varianten_BezeichnungField = value;
            }
        }
        
        /// <remarks/>
        public ProjektDaten_XMLProj_DatenAllgStandort Standort {
            get {
                return this.standortField;
            }
            set {
                this.standortField = value;
            }
        }
        
        /// <remarks/>
        public string AnzPVModuleGesamt {
            get {
                return this.anzPVModuleGesamtField;
            }
            set {
                this.anzPVModuleGesamtField = value;
            }
        }
        
        /// <remarks/>
        public string AnzPVModuleUnverschaltet {
            get {
                return this.anzPVModuleUnverschaltetField;
            }
            set {
                this.anzPVModuleUnverschaltetField = value;
            }
        }
        
        /// <remarks/>
        public string AnzBelegterFlaechen {
            get {
                return this.anzBelegterFlaechenField;
            }
            set {
                this.anzBelegterFlaechenField = value;
            }
        }
    }
}
#pragma warning restore 1591
