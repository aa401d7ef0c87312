/*
 * Define the document root that XmlSerializer reads and writes. It holds an Identifikation string,
 * a repeated list of ReferenzModul entries, a VersionsNr string and one Verschaltung tree.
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
    /// The root element takes the class name Modulverschaltung_PVSol in no namespace, so files must
    /// use that name without a namespace.
    /// </summary>
    [Serializable, GeneratedCode("xsd", "2.0.50727.3038"), XmlType(AnonymousType=true), XmlRoot(Namespace="", IsNullable=false), DebuggerStepThrough, DesignerCategory("code")]
    public class Modulverschaltung_PVSol
    {
        private string identifikationField;
        private Modul_PVSOLType[] referenzModulField;
        private string versionsNrField;
        private VerschaltungType verschaltungField;

        [MethodImpl(MethodImplOptions.NoInlining)]
        public Modulverschaltung_PVSol()
        {
            // The serializer calls this constructor before reading, so a file without a VersionsNr
            // element still yields "1.0", while a file that has one overwrites it.
            this.versionsNrField = "1.0";
        }

        public string Identifikation
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.identifikationField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.identifikationField = value;
            }
        }

        /// <summary>
        /// ReferenzModul entries repeat as sibling elements with no wrapper, and a null array
        /// writes none.
        /// </summary>
        [XmlElement("ReferenzModul")]
        public Modul_PVSOLType[] ReferenzModul
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.referenzModulField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.referenzModulField = value;
            }
        }

        public string VersionsNr
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.versionsNrField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.versionsNrField = value;
            }
        }

        public VerschaltungType Verschaltung
        {
            [MethodImpl(MethodImplOptions.NoInlining)]
            get
            {
                return this.verschaltungField;
            }
            [MethodImpl(MethodImplOptions.NoInlining)]
            set
            {
                this.verschaltungField = value;
            }
        }
    }
}
