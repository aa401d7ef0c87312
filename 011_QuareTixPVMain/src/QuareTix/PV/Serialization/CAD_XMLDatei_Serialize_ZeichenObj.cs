/*
 * Define type-specific sub-records that XmlSerializer maps for ZeichenObjektType. Most of them
 * contain further ZeichenObjektType values or arrays, so objects can nest inside objects to any
 * depth, while Zuordn_XML holds only strings. Two of them use XmlChoiceIdentifier so that one
 * property can stand for either of two element names, with a companion enum value or array
 * recording which name each item uses. Nothing here computes or checks anything: the serializer
 * creates each record with its parameterless constructor and fills the properties it finds,
 * leaving the rest null.
 */
namespace QuareTix.PV.Serialization
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Runtime.CompilerServices;
    using System.Xml.Serialization;

    /// <summary>
    /// Combines two strings, an Abstand record, one PVModul object and a repeated list of
    /// Modulreihe objects. The PVModul and each Modulreihe are full ZeichenObjektType values, so
    /// one element can contain whole nested object trees.
    /// </summary>
    [Serializable, GeneratedCode("xsd", "2.0.50727.3038"), DebuggerStepThrough, XmlType(AnonymousType=true), DesignerCategory("code")]
    public class ZeichenObjektTypeSpezifDatenModulreihenFormation
    {
        private string hinterlueftungField;
        private AbstandTypeEinf abstandField;
        private string moSys_GUIDField;
        private ZeichenObjektType[] modulreiheField;
        private ZeichenObjektType pVModulField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeSpezifDatenModulreihenFormation()
        {
        }

        public AbstandTypeEinf Abstand
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.abstandField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.abstandField = value;
            }
        }

        public string Hinterlueftung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.hinterlueftungField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.hinterlueftungField = value;
            }
        }

        /// <summary>
        /// MoSys_GUID is plain text; nothing here checks its format.
        /// </summary>
        public string MoSys_GUID
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.moSys_GUIDField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.moSys_GUIDField = value;
            }
        }

        /// <summary>
        /// Modulreihe objects repeat as sibling elements with no wrapper, and a null array writes
        /// none.
        /// </summary>
        [XmlElement("Modulreihe")]
        public ZeichenObjektType[] Modulreihe
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.modulreiheField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.modulreiheField = value;
            }
        }

        public ZeichenObjektType PVModul
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.pVModulField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.pVModulField = value;
            }
        }
    }

    /// <summary>
    /// Two single ZeichenObjektType children, Modultisch and TrackerGestell; each is omitted from
    /// the output when null.
    /// </summary>
    [Serializable, DesignerCategory("code"), DebuggerStepThrough, XmlType(AnonymousType=true), GeneratedCode("xsd", "2.0.50727.3038")]
    public class ZeichenObjektTypeSpezifDatenTracker
    {
        private ZeichenObjektType modultischField;
        private ZeichenObjektType trackerGestellField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeSpezifDatenTracker()
        {
        }

        public ZeichenObjektType Modultisch
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.modultischField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.modultischField = value;
            }
        }

        public ZeichenObjektType TrackerGestell
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.trackerGestellField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.trackerGestellField = value;
            }
        }
    }

    /// <summary>
    /// Items and ItemsElementName are parallel arrays: entry i of ItemsElementName chooses whether
    /// Items[i] is written as a Mast or a Winkelstütze element, and on reading the serializer fills
    /// both arrays from the element names it meets. For example, two items with names set to
    /// Winkelstütze then Mast write one Winkelstütze element followed by one Mast element. Set both
    /// arrays together with equal length before serializing, or the serializer cannot name the
    /// elements and fails.
    /// </summary>
    [Serializable, DebuggerStepThrough, XmlType(AnonymousType=true), GeneratedCode("xsd", "2.0.50727.3038"), DesignerCategory("code")]
    public class ZeichenObjektTypeSpezifDatenTrackerGestell
    {
        private ZeichenObjektType[] itemsField;
        private ItemsChoiceType[] itemsElementNameField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeSpezifDatenTrackerGestell()
        {
        }

        /// <summary>
        /// Both element names map to the same ZeichenObjektType, so the item type alone cannot tell
        /// them apart; XmlChoiceIdentifier points to ItemsElementName for that.
        /// </summary>
        [XmlElement("Mast", typeof(ZeichenObjektType)), XmlElement("Winkelstütze", typeof(ZeichenObjektType)), XmlChoiceIdentifier("ItemsElementName")]
        public ZeichenObjektType[] Items
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.itemsField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.itemsField = value;
            }
        }

        /// <summary>
        /// XmlIgnore keeps this array out of the XML as an element of its own; it only carries the
        /// element name for each Items entry.
        /// </summary>
        [XmlElement("ItemsElementName"), XmlIgnore]
        public ItemsChoiceType[] ItemsElementName
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.itemsElementNameField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.itemsElementNameField = value;
            }
        }
    }

    [Serializable, DesignerCategory("code"), DebuggerStepThrough, XmlType(AnonymousType=true), GeneratedCode("xsd", "2.0.50727.3038")]
    public class ZeichenObjektTypeSpezifDatenVarHaus
    {
        private ZeichenObjektType[] etageField;
        private string hatDachUeberstandField;
        private string hatFensterAttrappenField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeSpezifDatenVarHaus()
        {
        }

        /// <summary>
        /// Etage entries repeat as sibling elements, each a full ZeichenObjektType, so every entry
        /// can nest further objects.
        /// </summary>
        [XmlElement("Etage")]
        public ZeichenObjektType[] Etage
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.etageField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.etageField = value;
            }
        }

        /// <summary>
        /// HatDachUeberstand and HatFensterAttrappen are text, so which values count as set is
        /// decided by the reading code.
        /// </summary>
        public string HatDachUeberstand
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.hatDachUeberstandField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.hatDachUeberstandField = value;
            }
        }

        public string HatFensterAttrappen
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.hatFensterAttrappenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.hatFensterAttrappenField = value;
            }
        }
    }

    /// <summary>
    /// Holds one Item, written as either Mauer or Schornstein, both of type EinfacheSkalierungType;
    /// ItemElementName decides which.
    /// </summary>
    [Serializable, GeneratedCode("xsd", "2.0.50727.3038"), DesignerCategory("code"), XmlType(AnonymousType=true), DebuggerStepThrough]
    public class ZeichenObjektTypeSpezifDatenXObjekt
    {
        private EinfacheSkalierungType itemField;
        private ItemChoiceType itemElementNameField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeSpezifDatenXObjekt()
        {
        }

        [XmlElement("Mauer", typeof(EinfacheSkalierungType)), XmlElement("Schornstein", typeof(EinfacheSkalierungType)), XmlChoiceIdentifier("ItemElementName")]
        public EinfacheSkalierungType Item
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.itemField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.itemField = value;
            }
        }

        /// <summary>
        /// A single enum value, not an array, because Item is single. As a value type it is never
        /// null and starts at the enum's zero value, so set it to match Item before serializing, or
        /// the element gets that default name.
        /// </summary>
        [XmlIgnore]
        public ItemChoiceType ItemElementName
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.itemElementNameField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.itemElementNameField = value;
            }
        }
    }

    /// <summary>
    /// Holds two separate single ZeichenObjektType children, Modulformation and Modulformation2,
    /// each written as its own element and omitted when null, plus one text GUID.
    /// </summary>
    [Serializable, DebuggerStepThrough, GeneratedCode("xsd", "2.0.50727.3038"), XmlType(AnonymousType=true), DesignerCategory("code")]
    public class ZeichenObjektTypeSpezifDatenModulreihe
    {
        private string mosys_GUIDField;
        private ZeichenObjektType modulformationField;
        private ZeichenObjektType modulformation2Field;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeSpezifDatenModulreihe()
        {
        }

        /// <summary>
        /// Only the property name MoSys_GUID reaches the XML; the differently cased field name has
        /// no effect on the element.
        /// </summary>
        public string MoSys_GUID
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.mosys_GUIDField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.mosys_GUIDField = value;
            }
        }

        public ZeichenObjektType Modulformation
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.modulformationField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.modulformationField = value;
            }
        }

        public ZeichenObjektType Modulformation2
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.modulformation2Field;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.modulformation2Field = value;
            }
        }
    }

    /// <summary>
    /// Three index values stored as text, so any lookup by them needs parsing, and null or
    /// non-numeric text has to be handled by the reader.
    /// </summary>
    [Serializable, DebuggerStepThrough, DesignerCategory("code"), XmlType(AnonymousType=true), GeneratedCode("xsd", "2.0.50727.3038")]
    public class ZeichenObjektTypeZuordn_XML
    {
        private string index_BezugsFlaecheField;
        private string index_BezugsObjField;
        private string index_BezugsUnterObjField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ZeichenObjektTypeZuordn_XML()
        {
        }

        public string Index_BezugsFlaeche
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.index_BezugsFlaecheField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.index_BezugsFlaecheField = value;
            }
        }

        public string Index_BezugsObj
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.index_BezugsObjField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.index_BezugsObjField = value;
            }
        }

        public string Index_BezugsUnterObj
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.index_BezugsUnterObjField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.index_BezugsUnterObjField = value;
            }
        }
    }
}
