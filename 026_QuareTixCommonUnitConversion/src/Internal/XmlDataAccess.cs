/*
 * Reads and writes the unit-conversion data (units, quantities, unit systems and the assignments
 * linking them) as one XML file through the IDataAccess contract. Init only records the file path,
 * and every load or save call reopens the file into a fresh XmlDocument, so each call sees what is
 * on disk at that moment. A load walks the elements of one section under the document element and
 * builds one object per element. A save clears that section, rebuilds it from the given
 * collection, writes the whole document back and reloads it. The sections are handled separately,
 * so saving units leaves quantities, systems and assignments on disk as they were.
 */
namespace QuareTix.Common.UnitConversion.Internal
{
    using System;
    using System.Collections.Generic;
    using System.Xml;
    using System.Runtime.CompilerServices;
    using QuareTix.Common.UnitConversion;

    /// <summary>
    /// This class defines method to manage persistance of the Units repository
    /// to an XML file. See the overloaded methods in UnitSystem, for example, to
    /// bind a UnitSystem to XML data.
    /// </summary>
    internal class XmlDataAccess : IDataAccess
    {
        #region Fields
        /// <summary>
        /// Used both to split the Dimension attribute on load and to join it on save, so a file
        /// written here reads back into the same dimension text.
        /// </summary>
        private const char DimensionSeparator = ',';

        /// <summary>
        /// Section and element names; each section sits directly under the document element and
        /// holds one child element per stored item.
        /// </summary>
        private const string DataRootElementName = "DataRoot";
        private const string Unit_RootElementName = "Units";
        private const string Unit_ElementName = "Unit";
        private const string Quantity_RootElementName = "Quantities";
        private const string Quantity_ElementName = "Quantity";
        private const string System_RootElementName = "Systems";
        private const string System_ElementName = "System";
        private const string AssignedUnit_RootElementName = "AssignedUnits";
        private const string AssignedUnit_ElementName = "AssignedUnit";

        /// <summary>
        /// Attribute names; every item is stored entirely in attributes of its element, with no
        /// child text.
        /// </summary>
        private const string Id_AttributeName = "ID";
        private const string Name_AttributeName = "Name";
        private const string Symbol_AttributeName = "Symbol";
        private const string Factor_AttributeName = "Factor";
        private const string Offset_AttributeName = "Offset";
        private const string Dimension_AttributeName = "Dimension";
        private const string SystemId_AttributeName = "SystemID";
        private const string QuantityId_AttributeName = "QuantityID";
        private const string UnitId_AttributeName = "UnitID";
        private const string RemoveAllowed_AttributeName = "RemoveAllowed";
        private const string IsStandard_AttributeName = "IsStandard";

        /// <summary>
        /// Path set by Init; every open and save uses it, so Init must run before any load or save.
        /// </summary>
        private string databaseFile;
        /// <summary>
        /// Replaced by OpenXmlFile on every load and save and read by those methods right after; it
        /// is not kept in step with the file between calls.
        /// </summary>
        private XmlDocument xmlDoc;
        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="XmlDataAccess"/> class.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public XmlDataAccess() { }
        #endregion

        #region IDataAccess Members
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void Init(string databaseFile)
        {
            // Only stores the path; a missing or malformed file is not detected here but by the
            // first load or save.
            this.databaseFile = databaseFile;
        }
        #endregion

        #region Implementation
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void OpenXmlFile()
        {
            // A new document each time discards any in-memory edits made to the previous instance
            // that were not saved.
            xmlDoc = new XmlDocument();
            // With no resolver, external resources such as a referenced DTD or external entity are
            // not fetched while loading.
            xmlDoc.XmlResolver = null;
            // Throws if the file cannot be read or is not well-formed XML.
            xmlDoc.Load(databaseFile);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private void SaveXmlFile()
        {
            Validate();
            // Overwrites the whole file with the in-memory document, including sections this call
            // did not change.
            xmlDoc.Save(databaseFile);

            //Read the updated xml file so the next unit that needs to be stored
            //will be added to the updated xmlDoc and not to the old xmlDoc
            //This prevents removing the first stored Unit (in case the first unit 
            //was removed)
            OpenXmlFile();
        }

        /// <summary>
        /// Perform some optional validation.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        private void Validate()
        {
        }

        /// <summary>
        /// Return all Units from xmlfile.
        /// </summary>
        /// <returns>All defined units.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Dictionary<Guid, Unit> LoadUnits()
        {
            // Reading a freshly opened document means units saved by an earlier call are seen
            // here.
            OpenXmlFile();

            Dictionary<Guid, Unit> units = new Dictionary<Guid, Unit>();
            // Requires a Units element directly under the document element; if it is absent
            // SelectSingleNode returns null and this line throws. Elements of any other name
            // inside the section are ignored.
            XmlNodeList unitList = xmlDoc.DocumentElement.SelectSingleNode(Unit_RootElementName).SelectNodes(Unit_ElementName);
            foreach (XmlNode node in unitList)
            {
                // Every attribute read in this loop is required: a missing one makes the indexer
                // return null and the InnerText read throws. The Guid constructor accepts the
                // hyphenated form written by Guid.ToString, with or without braces.
                Guid id = new Guid(node.Attributes[Id_AttributeName].InnerText);
                String name = node.Attributes[Name_AttributeName].InnerText;
                String symbol = node.Attributes[Symbol_AttributeName].InnerText;
                // Invariant culture makes "0.3048" parse as 0.3048 whatever the machine locale,
                // matching the invariant formatting used by SaveUnits.
                Double factor = Convert.ToDouble(node.Attributes[Factor_AttributeName].InnerText, System.Globalization.CultureInfo.InvariantCulture);
                Double offset = Convert.ToDouble(node.Attributes[Offset_AttributeName].InnerText, System.Globalization.CultureInfo.InvariantCulture);
                // The text is split on the comma separator, the same form Dimension.ToString(',')
                // produces in SaveUnits.
                Dimension dim = new Dimension(node.Attributes[Dimension_AttributeName].InnerText, DimensionSeparator);

                // Dictionary.Add throws on a repeated ID, so two Unit elements with the same ID
                // make the whole load fail.
                units.Add(id, new Unit(id, name, symbol, factor, offset, dim));
            }
            
            Validate();

            return units;
        }

        /// <summary>
        /// Save the specified units to xml file.
        /// </summary>
        /// <param name="units">Units to save.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SaveUnits(IDictionary<Guid, Unit> units)
        {
            OpenXmlFile();

            // Same precondition as LoadUnits: a missing Units section throws before anything is
            // written.
            XmlNode rootNode = xmlDoc.DocumentElement.SelectSingleNode(Unit_RootElementName);
            // RemoveAll drops every child and any attributes of the section element, so units
            // absent from the dictionary disappear from the file; the dictionary is the complete
            // new content, not a set of changes.
            rootNode.RemoveAll();
            // Elements are written in the dictionary's enumeration order, and only Value.ID is
            // stored, so on reload each unit is keyed by its own ID rather than by the dictionary
            // key.
            foreach (KeyValuePair<Guid, Unit> item in units)
            {
                XmlNode unitNode;
                XmlAttribute newAttribute;

                unitNode = xmlDoc.CreateElement(Unit_ElementName);
                rootNode.AppendChild(unitNode);

                newAttribute = xmlDoc.CreateAttribute(Id_AttributeName);
                newAttribute.InnerText = item.Value.ID.ToString();
                unitNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Name_AttributeName);
                newAttribute.InnerText = item.Value.Name;
                unitNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Symbol_AttributeName);
                newAttribute.InnerText = item.Value.Symbol;
                unitNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Factor_AttributeName);
                // Invariant formatting always writes a period as decimal separator, keeping the
                // round trip with LoadUnits.
                newAttribute.InnerText = item.Value.Factor.ToString(System.Globalization.CultureInfo.InvariantCulture);
                unitNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Offset_AttributeName);
                newAttribute.InnerText = item.Value.Offset.ToString(System.Globalization.CultureInfo.InvariantCulture);
                unitNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Dimension_AttributeName);
                newAttribute.InnerText = item.Value.Dimension.ToString(DimensionSeparator);
                unitNode.Attributes.Append(newAttribute);
            }

            // Writes the file and reloads it, so xmlDoc afterwards reflects what is on disk.
            SaveXmlFile();
            // This call sees the reloaded document, not the one that was just built.
            Validate();
        }

        /// <summary>
        /// Return all Quantities from xmlfile.
        /// </summary>
        /// <returns>All defined Quantities.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public Dictionary<Guid, Quantity> LoadQuantities()
        {
            OpenXmlFile();

            Dictionary<Guid, Quantity> quantities = new Dictionary<Guid, Quantity>();
            // Requires a Quantities section under the document element, with the same
            // missing-section and missing-attribute behaviour as LoadUnits.
            XmlNodeList quantityList = xmlDoc.DocumentElement.SelectSingleNode(Quantity_RootElementName).SelectNodes(Quantity_ElementName);

            foreach (XmlNode node in quantityList)
            {
                Guid id = new Guid(node.Attributes[Id_AttributeName].InnerText);
                String name = node.Attributes[Name_AttributeName].InnerText;
                Dimension dim = new Dimension(node.Attributes[Dimension_AttributeName].InnerText, DimensionSeparator);

                // A repeated quantity ID throws on Dictionary.Add and aborts the load.
                quantities.Add(id, new Quantity(id, name, dim));
            }

            Validate();
            
            return quantities;
        }

        /// <summary>
        /// Save the specified quantities to xml file.
        /// </summary>
        /// <param name="quantities">Quantities to save.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SaveQuantities(IDictionary<Guid, Quantity> quantities)
        {
            OpenXmlFile();

            XmlNode rootNode = xmlDoc.DocumentElement.SelectSingleNode(Quantity_RootElementName);
            // Replaces the whole Quantities section with the given collection, as SaveUnits does
            // for units.
            rootNode.RemoveAll();
            foreach (KeyValuePair<Guid, Quantity> item in quantities)
            {
                XmlNode groesseNode;
                XmlAttribute newAttribute;

                groesseNode = xmlDoc.CreateElement(Quantity_ElementName);
                rootNode.AppendChild(groesseNode);

                newAttribute = xmlDoc.CreateAttribute(Id_AttributeName);
                newAttribute.InnerText = item.Value.ID.ToString();
                groesseNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Name_AttributeName);
                newAttribute.InnerText = item.Value.Name;
                groesseNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Dimension_AttributeName);
                // Same separator as LoadQuantities, so the dimension text reads back unchanged.
                newAttribute.InnerText = item.Value.Dimension.ToString(DimensionSeparator);
                groesseNode.Attributes.Append(newAttribute);
            }

            SaveXmlFile();
            Validate();
        }

        /// <summary>
        /// Return all Systems from xmlfile.
        /// </summary>
        /// <returns>All defined Systems.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IDictionary<Guid, UnitSystem> LoadSystems(IUnitConverterRepository unitConverterRepository)
        {
            OpenXmlFile();

            Dictionary<Guid, UnitSystem> systems = new Dictionary<Guid, UnitSystem>();
            // Requires a Systems section under the document element; every attribute of each
            // System element is required.
            XmlNodeList systemList = xmlDoc.DocumentElement.SelectSingleNode(System_RootElementName).SelectNodes(System_ElementName);

            foreach (XmlNode node in systemList)
            {
                Guid id = new Guid(node.Attributes[Id_AttributeName].InnerText);
                String name = node.Attributes[Name_AttributeName].InnerText;
                // Convert.ToBoolean accepts "True" or "False" in any letter case and throws
                // FormatException for other text such as "1" or "yes".
                Boolean removeAllowed = Convert.ToBoolean(node.Attributes[RemoveAllowed_AttributeName].InnerText);

                // The repository given by the caller is handed to every UnitSystem created here.
                systems.Add(id, new UnitSystem(id, name, removeAllowed, unitConverterRepository));
            }

            Validate();

            return systems;
        }

        /// <summary>
        /// Save the specified systems to xml file.
        /// </summary>
        /// <param name="systems">Systems to save.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SaveSystems(IDictionary<Guid, UnitSystem> systems)
        {
            OpenXmlFile();

            XmlNode rootNode = xmlDoc.DocumentElement.SelectSingleNode(System_RootElementName);
            // Clears the Systems section so it holds exactly the given systems after the save.
            rootNode.RemoveAll();
            foreach (KeyValuePair<Guid, UnitSystem> item in systems)
            {
                XmlNode systemNode;
                XmlAttribute newAttribute;

                systemNode = xmlDoc.CreateElement(System_ElementName);
                rootNode.AppendChild(systemNode);

                newAttribute = xmlDoc.CreateAttribute(Id_AttributeName);
                newAttribute.InnerText = item.Value.ID.ToString();
                systemNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(Name_AttributeName);
                newAttribute.InnerText = item.Value.Name;
                systemNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(RemoveAllowed_AttributeName);
                // Boolean.ToString writes "True" or "False", which Convert.ToBoolean reads back in
                // LoadSystems.
                newAttribute.InnerText = item.Value.RemoveAllowed.ToString();
                systemNode.Attributes.Append(newAttribute);
            }

            SaveXmlFile();
            Validate();
        }

        /// <summary>
        /// Return all AssignedUnits from xmlfile.
        /// </summary>
        /// <returns>All defined AssignedUnits.</returns>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public IList<AssignedUnit> LoadAssignedUnits(IUnitConverterRepository unitConverterRepository)
        {
            OpenXmlFile();

            List<AssignedUnit> assignedUnits = new List<AssignedUnit>();
            // Assignments go into a list, not a dictionary, so repeated system, quantity and unit
            // triples are kept as separate entries and no uniqueness is checked.
            XmlNodeList assignedUnitList = xmlDoc.DocumentElement.SelectSingleNode(AssignedUnit_RootElementName).SelectNodes(AssignedUnit_ElementName);

            foreach (XmlNode node in assignedUnitList)
            {
                Guid systemId = new Guid(node.Attributes[SystemId_AttributeName].InnerText);
                Guid quantityId = new Guid(node.Attributes[QuantityId_AttributeName].InnerText);
                Guid unitId = new Guid(node.Attributes[UnitId_AttributeName].InnerText);
                // IsStandard is the only optional attribute: when it is absent the &&
                // short-circuits, so an element with only SystemID, QuantityID and UnitID loads
                // with isStandard false.
                XmlAttribute isStandardAttribute = node.Attributes[IsStandard_AttributeName];
                Boolean isStandard = (isStandardAttribute != null) && Convert.ToBoolean(isStandardAttribute.InnerText);

                AssignedUnit assignedUnit = new AssignedUnit(systemId, quantityId, unitId, isStandard);
                assignedUnits.Add(assignedUnit);
            }

            Validate();

            return assignedUnits;
        }

        /// <summary>
        /// Save the specified AssignedUnits to xml file.
        /// </summary>
        /// <param name="assignedUnits">AssignedUnits to save.</param>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public void SaveAssignedUnits(IList<AssignedUnit> assignedUnits)
        {
            OpenXmlFile();

            XmlNode rootNode = xmlDoc.DocumentElement.SelectSingleNode(AssignedUnit_RootElementName);
            // Replaces the whole AssignedUnits section; list order becomes element order in the
            // file.
            rootNode.RemoveAll();
            foreach (AssignedUnit item in assignedUnits)
            {
                XmlNode systemNode;
                XmlAttribute newAttribute;

                systemNode = xmlDoc.CreateElement(AssignedUnit_ElementName);
                rootNode.AppendChild(systemNode);

                newAttribute = xmlDoc.CreateAttribute(SystemId_AttributeName);
                newAttribute.InnerText = item.SystemId.ToString();
                systemNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(QuantityId_AttributeName);
                newAttribute.InnerText = item.QuantityId.ToString();
                systemNode.Attributes.Append(newAttribute);

                newAttribute = xmlDoc.CreateAttribute(UnitId_AttributeName);
                newAttribute.InnerText = item.UnitId.ToString();
                systemNode.Attributes.Append(newAttribute);

                // IsStandard is always written, so after one save every assignment carries the
                // attribute even if it was absent when loaded.
                newAttribute = xmlDoc.CreateAttribute(IsStandard_AttributeName);
                newAttribute.InnerText = item.IsStandard.ToString();
                systemNode.Attributes.Append(newAttribute);
            }

            SaveXmlFile();
            Validate();
        }
        #endregion
    }
}
