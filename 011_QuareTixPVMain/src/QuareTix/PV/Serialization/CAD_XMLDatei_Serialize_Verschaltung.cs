/*
 * Describe a nested record tree for XmlSerializer. VerschaltungType holds one
 * KabelverlusteGesamtAnlage record and a list of TeilAnlage entries. Each TeilAnlage pairs one
 * ElektrStrangType record under AllgDaten with a list of WechselRichter entries, and
 * ElektrStrangType is a flat record of text fields. The types only store values and share no
 * state: the serializer builds each object through its public parameterless constructor and then
 * sets the properties it finds in the XML, so any absent element leaves its property null. Every
 * leaf value here is a string, so numbers, flags and GUIDs pass through unparsed and unchecked.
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
    /// Carries no logic, so any check of completeness or consistency between the cable-loss record
    /// and the TeilAnlage list has to happen in the code that fills or reads it.
    /// </summary>
    [Serializable, GeneratedCode("xsd", "2.0.50727.3038"), DebuggerStepThrough, DesignerCategory("code")]
    public class VerschaltungType
    {
        private KabelverlusteGesamtAnlage kabelverlusteGesamtAnlageField;
        private VerschaltungTypeTeilAnlage[] teilAnlageField;

        /// <summary>
        /// XmlSerializer needs this public parameterless constructor to create the object before it
        /// sets properties. It leaves both fields null, so a new instance has neither a
        /// KabelverlusteGesamtAnlage record nor a TeilAnlage list.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public VerschaltungType()
        {
        }

        /// <summary>
        /// Serialized as one child element named after the property, since no attribute renames it;
        /// if the XML holds no such element, the value stays null.
        /// </summary>
        public KabelverlusteGesamtAnlage KabelverlusteGesamtAnlage
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.kabelverlusteGesamtAnlageField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.kabelverlusteGesamtAnlageField = value;
            }
        }

        /// <summary>
        /// The array is written as TeilAnlage elements repeated directly inside this element, with
        /// no wrapping list element, and a null array writes none. For example, three entries give
        /// three sibling TeilAnlage elements in array order.
        /// </summary>
        [XmlElement("TeilAnlage")]
        public VerschaltungTypeTeilAnlage[] TeilAnlage
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.teilAnlageField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.teilAnlageField = value;
            }
        }
    }

    /// <summary>
    /// AnonymousType=true maps this class to the type declared inline in the TeilAnlage element
    /// rather than to a named schema type, so it exists only as the content of TeilAnlage.
    /// </summary>
    [Serializable, GeneratedCode("xsd", "2.0.50727.3038"), DebuggerStepThrough, XmlType(AnonymousType=true), DesignerCategory("code")]
    public class VerschaltungTypeTeilAnlage
    {
        private ElektrStrangType allgDatenField;
        private VerschaltungTypeTeilAnlageWechselRichter[] wechselRichterField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public VerschaltungTypeTeilAnlage()
        {
        }

        /// <summary>
        /// General data of the TeilAnlage, read and written as one AllgDaten element of type
        /// ElektrStrangType; null when the element is absent.
        /// </summary>
        public ElektrStrangType AllgDaten
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.allgDatenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.allgDatenField = value;
            }
        }

        /// <summary>
        /// WechselRichter entries repeat as sibling elements beside AllgDaten, with no wrapper; the
        /// serializer builds the array from them in document order, and a null array writes
        /// nothing.
        /// </summary>
        [XmlElement("WechselRichter")]
        public VerschaltungTypeTeilAnlageWechselRichter[] WechselRichter
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.wechselRichterField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.wechselRichterField = value;
            }
        }
    }

    /// <summary>
    /// Flat record of nineteen text properties with no nested objects. Each property maps to a
    /// child element of exactly the same name, including any _XML suffix, so renaming a property
    /// changes the XML it reads and writes.
    /// </summary>
    [Serializable, DebuggerStepThrough, DesignerCategory("code"), GeneratedCode("xsd", "2.0.50727.3038")]
    public class ElektrStrangType
    {
        private string bezeichnung_XMLField;
        private string bezTechn_XMLField;
        private string disabledField;
        private string fixiertField;
        private string flag_IstAnlWRField;
        private string gUID_XMLField;
        private string haeufigkeitGleicherElektrKnotenField;
        private string hatLeistungsOptimiererField;
        private string indexGleicherElektrKnotenField;
        private string kabelVollstaendigField;
        private string nummerField;
        private string relativeKabelVerlusteField;
        private string sortiertField;
        private string statusVerschalt_XMLField;
        private string typ_XMLField;
        private string verschaltArt_XMLField;
        private string verschaltStart_XMLField;
        private string verschaltVerlauf_XMLField;
        private string zuorndnGUID_XMLField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public ElektrStrangType()
        {
        }

        /// <summary>
        /// A null value writes no Bezeichnung_XML element at all, because these string elements are
        /// not marked nillable, while an empty string writes an empty element.
        /// </summary>
        public string Bezeichnung_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.bezeichnung_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.bezeichnung_XMLField = value;
            }
        }

        public string BezTechn_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.bezTechn_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.bezTechn_XMLField = value;
            }
        }

        /// <summary>
        /// Disabled, like every property of this record, accepts any text. Nothing here converts
        /// it, so what values such as true, 1 or an empty string mean is decided only by the code
        /// that reads it.
        /// </summary>
        public string Disabled
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.disabledField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.disabledField = value;
            }
        }

        public string Fixiert
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.fixiertField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.fixiertField = value;
            }
        }

        public string Flag_IstAnlWR
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.flag_IstAnlWRField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.flag_IstAnlWRField = value;
            }
        }

        /// <summary>
        /// GUID_XML is kept as plain text, so nothing here checks its format.
        /// </summary>
        public string GUID_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.gUID_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.gUID_XMLField = value;
            }
        }

        /// <summary>
        /// HaeufigkeitGleicherElektrKnoten and IndexGleicherElektrKnoten are strings, so any
        /// arithmetic or comparison on them needs parsing first, and null or non-numeric text must
        /// be handled there.
        /// </summary>
        public string HaeufigkeitGleicherElektrKnoten
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.haeufigkeitGleicherElektrKnotenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.haeufigkeitGleicherElektrKnotenField = value;
            }
        }

        public string HatLeistungsOptimierer
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.hatLeistungsOptimiererField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.hatLeistungsOptimiererField = value;
            }
        }

        public string IndexGleicherElektrKnoten
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.indexGleicherElektrKnotenField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.indexGleicherElektrKnotenField = value;
            }
        }

        public string KabelVollstaendig
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.kabelVollstaendigField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.kabelVollstaendigField = value;
            }
        }

        public string Nummer
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.nummerField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.nummerField = value;
            }
        }

        /// <summary>
        /// Stored as text exactly as written, so parsing it as a number must use the same decimal
        /// format the writer used.
        /// </summary>
        public string RelativeKabelVerluste
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.relativeKabelVerlusteField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.relativeKabelVerlusteField = value;
            }
        }

        public string Sortiert
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.sortiertField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.sortiertField = value;
            }
        }

        public string StatusVerschalt_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.statusVerschalt_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.statusVerschalt_XMLField = value;
            }
        }

        public string Typ_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.typ_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.typ_XMLField = value;
            }
        }

        public string VerschaltArt_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.verschaltArt_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.verschaltArt_XMLField = value;
            }
        }

        public string VerschaltStart_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.verschaltStart_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.verschaltStart_XMLField = value;
            }
        }

        public string VerschaltVerlauf_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.verschaltVerlauf_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.verschaltVerlauf_XMLField = value;
            }
        }

        /// <summary>
        /// The element name must match this spelling exactly. A differently spelled element is
        /// skipped as unknown and leaves this property null.
        /// </summary>
        public string ZuorndnGUID_XML
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.zuorndnGUID_XMLField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.zuorndnGUID_XMLField = value;
            }
        }
    }
}
