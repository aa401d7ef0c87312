using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Runtime.CompilerServices;

namespace QuareTix.PV.Serialization
{
    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType=true)]
    public class ZeichenObjektTypeSpezifDaten {
        
        private object itemField;

        private ItemChoiceType2 itemElementNameField;

        [XmlElement("Abhang", typeof(string))]
        [XmlElement("RandAbst_HuellFL", typeof(string))]
        [XmlElement("Tracker", typeof(ZeichenObjektTypeSpezifDatenTracker))]
        [XmlElement("Hfgk_XML", typeof(Hfgk_XMLType))]
        [XmlElement("HorizontLinie", typeof(HorizontType))]
        [XmlElement("Gaube", typeof(ZeichenObjektTypeSpezifDatenGaube))]
        [XmlElement("Gruppenobjekt", typeof(ZeichenObjektType))]
        [XmlElement("Mauer", typeof(string))]
        [XmlElement("ModulreihenFormation", typeof(ZeichenObjektTypeSpezifDatenModulreihenFormation))]
        [XmlElement("Parabolantenne", typeof(ParabolantenneType))]
        [XmlElement("ModulFormation", typeof(ZeichenObjektTypeSpezifDatenModulFormation))]
        [XmlElement("TrackerGestell", typeof(ZeichenObjektTypeSpezifDatenTrackerGestell))]
        [XmlElement("DachGeschoss", typeof(ZeichenObjektTypeSpezifDatenDachGeschoss))]
        [XmlElement("Baum", typeof(ZeichenObjektTypeSpezifDatenBaum))]
        [XmlChoiceIdentifier("ItemElementName")]
        [XmlElement("X-Objekt", typeof(ZeichenObjektTypeSpezifDatenXObjekt))]
        [XmlElement("Modulreihe", typeof(ZeichenObjektTypeSpezifDatenModulreihe))]
        [XmlElement("Brandmauer", typeof(string))]
        [XmlElement("VarHaus", typeof(ZeichenObjektTypeSpezifDatenVarHaus))]
        [XmlElement("BezugsFlaechenObjekt", typeof(ZeichenObjektTypeSpezifDatenBezugsFlaechenObjekt))]
        public object Item {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.itemField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.itemField = value;
            }
        }

        [XmlIgnore()]
        public ItemChoiceType2 ItemElementName {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.itemElementNameField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.itemElementNameField = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [XmlType(AnonymousType = true)]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class ZeichenObjektTypeSpezifDatenBaum : BaumType
    {
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class BaumType {
        
        private string baumtypField;

        private string baumHoeheField;

        private BaumTypeKrone kroneField;

        private string stammDurchmesserField;

        private AbschGradeType kronenAbschGrad_MonatField;

        public string Baumtyp {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.baumtypField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.baumtypField = value;
            }
        }

        public string BaumHoehe {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.baumHoeheField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.baumHoeheField = value;
            }
        }

        public BaumTypeKrone Krone {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.kroneField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.kroneField = value;
            }
        }

        public string StammDurchmesser {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.stammDurchmesserField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.stammDurchmesserField = value;
            }
        }

        public AbschGradeType KronenAbschGrad_Monat {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.kronenAbschGrad_MonatField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.kronenAbschGrad_MonatField = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [XmlType(AnonymousType=true)]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class BaumTypeKrone {
        
        private string durchmesserField;

        private string hoeheField;

        private string hoeheSchwPktField;

        public string Durchmesser {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.durchmesserField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.durchmesserField = value;
            }
        }

        public string Hoehe {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.hoeheField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.hoeheField = value;
            }
        }

        public string HoeheSchwPkt {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.hoeheSchwPktField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.hoeheSchwPktField = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class AbschGradeType {
        
        private string janField;

        private string febField;

        private string marField;

        private string aprField;

        private string maiField;

        private string junField;

        private string julField;

        private string augField;

        private string sepField;

        private string oktField;

        private string novField;

        private string dezField;

        public string Jan {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.janField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.janField = value;
            }
        }

        public string Feb {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.febField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.febField = value;
            }
        }

        public string Mar {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.marField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.marField = value;
            }
        }

        public string Apr {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.aprField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.aprField = value;
            }
        }

        public string Mai {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.maiField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.maiField = value;
            }
        }

        public string Jun {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.junField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.junField = value;
            }
        }

        public string Jul {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.julField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.julField = value;
            }
        }

        public string Aug {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.augField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.augField = value;
            }
        }

        public string Sep {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.sepField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.sepField = value;
            }
        }

        public string Okt {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.oktField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.oktField = value;
            }
        }

        public string Nov {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.novField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.novField = value;
            }
        }

        public string Dez {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.dezField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.dezField = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class ZeichenObjektTypeSpezifDatenBezugsFlaechenObjekt {
        
        private object item;

        private ItemChoiceType1 itemElementName;

        [XmlElement("DachKamin", typeof(EinfacheSkalierungType))]
        [XmlElement("SperrZone", typeof(ZweifacheSkalierungType))]
        [XmlChoiceIdentifier("ItemElementName")]
        [XmlElement("Fenster", typeof(EinfacheSkalierungType))]
        [XmlElement("ModulFormation", typeof(ModulGruppeType))]
        [XmlElement("ModulReihe", typeof(ModulReiheType))]
        [XmlElement("DachGaube", typeof(ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektDachGaube))]
        [XmlElement("Modul", typeof(ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektModul))]
        public object Item {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.item;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.item = value;
            }
        }

        [XmlIgnore()]
        public ItemChoiceType1 ItemElementName {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.itemElementName;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.itemElementName = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType=true)]
    public class ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektDachGaube {
        
        private ZweifacheSkalierungType gaubenKoerperField;

        private ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektDachGaubeGaubenDach gaubenDachField;

        public ZweifacheSkalierungType GaubenKoerper {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.gaubenKoerperField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.gaubenKoerperField = value;
            }
        }

        public ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektDachGaubeGaubenDach GaubenDach {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.gaubenDachField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.gaubenDachField = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType=true)]
    public class ZeichenObjektTypeSpezifDatenBezugsFlaechenObjektDachGaubeGaubenDach {
        
        private AbmessungenType abmessungenField;

        private string vordereFL_AnpassenField;

        private string hintereFL_AnpassenField;

        public AbmessungenType Abmessungen {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.abmessungenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.abmessungenField = value;
            }
        }

        public string VordereFL_Anpassen {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.vordereFL_AnpassenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.vordereFL_AnpassenField = value;
            }
        }

        public string HintereFL_Anpassen {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.hintereFL_AnpassenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.hintereFL_AnpassenField = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class EinfacheSkalierungType {
        
        private AbmessEinfType ebene1Field;

        private AbmessEinfType ebene2Field;

        public AbmessEinfType Ebene1 {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.ebene1Field;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.ebene1Field = value;
            }
        }

        public AbmessEinfType Ebene2 {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.ebene2Field;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.ebene2Field = value;
            }
        }
    }

    [GeneratedCode("xsd", "2.0.50727.3038")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    public class AbmessEinfType {
        
        private string breiteField;

        private string tiefeField;

        private string hoeheField;

        public string Breite {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.breiteField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.breiteField = value;
            }
        }

        public string Tiefe {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.tiefeField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.tiefeField = value;
            }
        }

        public string Hoehe {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get {
                return this.hoeheField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set {
                this.hoeheField = value;
            }
        }
    }
}
