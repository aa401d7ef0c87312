using System;
using System.Linq;
using System.Xml;

namespace QuareTix.PV.DB.Infrastructure
{
    /// <summary>
    /// This class converts texts that are supplied with .net xml writer back from invalid format
    /// to valid format. After passing of this conversion you can read valid xml with .net xml reader.
    /// 
    /// You can use it like this:
    /// <![CDATA[
    /// 
    ///   XDocument doc = .........
    ///   XmlConvertReader xmlConvertReader = new XmlConvertReader(doc.CreateReader());
    ///   A.Base.ModelV4A1.RootData rootData4 = (A.Base.ModelV4A1.RootData)serMod4.Deserialize(xmlConvertReader);
    /// 
    /// ]]>
    /// </summary>
    public class XmlConvertReader : XmlReader
    {
        /// <summary>
        /// The wrapped reader; every call is forwarded here, so it must not be null.
        /// </summary>
        private XmlReader inner;

        /// <summary>
        /// Wraps an existing reader and forwards every member to it, changing only what
        /// NamespaceURI reports; closing this reader closes the inner one.
        /// </summary>
        public XmlConvertReader(XmlReader inner)
        {
            this.inner = inner;
        }

        // Return the number of attributes in the current node
        public override int AttributeCount
        {
            get { return inner.AttributeCount; }
        }

        // Return the base URI for the current node
        public override string BaseURI
        {
            get { return inner.BaseURI; }
        }

        // Close the reader
        public override void Close()
        {
            inner.Close();
        }

        // Return the levels of depth in the current node
        public override int Depth
        {
            get { return inner.Depth; }
        }

        // Return whether we reached end of stream
        public override bool EOF
        {
            get { return inner.EOF; }
        }

        // Return the attribute value indicated by an index value
        public override string GetAttribute(int i)
        {
            return inner.GetAttribute(i);
        }

        // Return the attribute value indicated by its name and namespace URI
        public override string GetAttribute(string name, string namespaceURI)
        {
            return inner.GetAttribute(name, namespaceURI);
        }

        // Return the attribute value indicated by its name
        public override string GetAttribute(string name)
        {
            return inner.GetAttribute(name);
        }

        // Return whether the current node is an empty element
        public override bool IsEmptyElement
        {
            get { return inner.IsEmptyElement; }
        }

        // Return the name of current node without namespace prefix
        public override string LocalName
        {
            get { return inner.LocalName; }
        }

        /// <summary>
        /// Prefix lookup still uses the inner reader, so it can return the namespace that
        /// NamespaceURI hides.
        /// </summary>
        public override string LookupNamespace(string prefix)
        {
            return inner.LookupNamespace(prefix);
        }

        public override bool MoveToAttribute(string name, string ns)
        {
            return inner.MoveToAttribute(name, ns);
        }

        public override bool MoveToAttribute(string name)
        {
            return inner.MoveToAttribute(name);
        }

        public override bool MoveToElement()
        {
            return inner.MoveToElement();
        }

        public override bool MoveToFirstAttribute()
        {
            return inner.MoveToFirstAttribute();
        }

        public override bool MoveToNextAttribute()
        {
            return inner.MoveToNextAttribute();
        }

        // Return the NameTable object
        public override System.Xml.XmlNameTable NameTable
        {
            get { return inner.NameTable; }
        }

        // Return the namespace URI associated with the specified prefix in the current namespace scope
        public override string NamespaceURI
        {
            get 
            {
                // Any namespace URI containing "xmlns" is reported as empty, so elements and
                // attributes bound to such a namespace look unqualified to the serializer; all
                // other nodes pass through unchanged.
                if (inner.NamespaceURI.Contains("xmlns"))
                {
                    return "";
                }
                else
                    return inner.NamespaceURI;
            }
        }

        // Return the XmlNodeType of the current node
        public override System.Xml.XmlNodeType NodeType
        {
            get { return inner.NodeType; }
        }

        // Return the namespace prefix associated with the current node
        public override string Prefix
        {
            get { return inner.Prefix; }
        }

        // Return the next node
        public override bool Read()
        {
            // Advancing is not filtered; namespace declaration attributes are still visited and
            // only their reported namespace changes.
            return inner.Read();
        }

        public override bool ReadAttributeValue()
        {
            return inner.ReadAttributeValue();
        }

        // Return the state of the current read
        public override System.Xml.ReadState ReadState
        {
            get { return inner.ReadState; }
        }

        // Resolve the current entity reference node
        public override void ResolveEntity()
        {
            inner.ResolveEntity();
        }

        // Return the text value of the current node
        public override string Value
        {
            get { return inner.Value; }
        }
    }
}
