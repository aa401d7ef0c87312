using System.Xml.Serialization;

namespace QuareTix.PV.Main.ProgramConfiguration
{
    /// <summary>
    /// The features file of the configuration archive (ConfigInfo.FeaturesXml), read by
    /// FeatureSettings.ReadFeatures: visible menu items, languages, unit systems, options, program
    /// switches and the features of the pages. Every entry is an element with an ID attribute.
    /// </summary>
    [XmlRoot("ConfigFile", IsNullable = false)]
    public class ConfigFile
    {
        public ConfigFileMenu Menu { get; set; }

        public ConfigFileProgram Program { get; set; }

        public ConfigFileFeatures Features { get; set; }
    }

    public class ConfigFileMenu
    {
        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] SubItems { get; set; }

        public ItemType Languages { get; set; }

        public ItemType Units { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] Options { get; set; }
    }

    public class ConfigFileProgram
    {
        public SubItemType FullMeteoSyn { get; set; }

        public SubItemType GenerateMeteo { get; set; }
    }

    public class ConfigFileFeatures
    {
        public ItemType Systems { get; set; }

        public ItemType FinancialAnalisys { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] Inverters { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] Meteo { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] Netz { get; set; }

        public ConfigFileFeaturesPVField PVField { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] Results { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] Simulation { get; set; }
    }

    public class ConfigFileFeaturesPVField
    {
        public ConfigFileFeaturesPVFieldMaxNumberOfModules MaxNumberOfModules { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] SubItems { get; set; }
    }

    public class ConfigFileFeaturesPVFieldMaxNumberOfModules
    {
        [XmlAttribute]
        public string Value { get; set; }
    }

    /// <summary>A switched-on entry: its ID names the feature.</summary>
    public class SubItemType
    {
        [XmlAttribute]
        public string ID { get; set; }
    }

    /// <summary>A group of entries; the group's own ID switches the group on.</summary>
    public class ItemType
    {
        [XmlAttribute]
        public string ID { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemType[] SubItems { get; set; }
    }

    /// <summary>
    /// The product constraints file (ConstraintSerializer): per product type (PT, ID = type GUID) the
    /// allowed companies (SubItems1), forbidden companies (2), forbidden products (3), disabled GUI
    /// ids (4) and allowed products (5).
    /// </summary>
    [XmlRoot("ConfigConst", IsNullable = false)]
    public class ConfigConst
    {
        [XmlElement("PT")]
        public ItemsType[] PT { get; set; }
    }

    public class ItemsType
    {
        [XmlAttribute]
        public string ID { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemsType[] SubItems1 { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemsType[] SubItems2 { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemsType[] SubItems3 { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemsType[] SubItems4 { get; set; }

        [XmlArrayItem("SubItem", IsNullable = false)]
        public SubItemsType[] SubItems5 { get; set; }
    }

    public class SubItemsType
    {
        [XmlAttribute]
        public string ID { get; set; }
    }
}
