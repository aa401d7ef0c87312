// Simulation results file of a project (SimResultsXML).
using System;
using System.Xml.Serialization;

namespace QuareTix.PV.Serialization
{
    /// <summary>
    /// XmlRoot keeps the root element named SimResultsXML. All result values are text, with no
    /// number check on read.
    /// </summary>
    [Serializable]
    [XmlRoot("SimResultsXML")]
    public class SimResultsXML
    {
        /// <summary>
        /// The model strings and the energy figure are single text elements without the yearly and
        /// monthly breakdown that ResultType carries.
        /// </summary>
        public string ModelString { get; set; }
        public string ModelStringWithoutShadow { get; set; }
        public string AvailablePVEnergyWithoutShadow { get; set; }
        public SimResultsXMLMeteoResults MeteoResults { get; set; }
        public SimResultsXMLVerbrauchResults VerbrauchResults { get; set; }
        public SimResultsXMLOffGridResults OffGridResults { get; set; }
        public SimResultsXMLBatteryResult BatteryResult { get; set; }
        /// <summary>
        /// Each per-item array is written as its own wrapper. The serializer keeps the order of
        /// entries within one array but does not relate an index in one array to an index in
        /// another.
        /// </summary>
        public SimResultsXMLPVModuleResult[] PVModuleResult { get; set; }
        public SimResultsXMLInverterResult[] InverterResult { get; set; }
        public SimResultsXMLClusterResult[] ClusterResult { get; set; }
        public SimResultsXMLEnergiebilanzResultsPVFeld[] EnergiebilanzResultsPVFeld { get; set; }
        public SimResultsXMLEnergiebilanzResultsVerschaltung[] EnergiebilanzResultsVerschaltung { get; set; }
        public SimResultsXMLEnergiebilanzResultsWr[] EnergiebilanzResultsWr { get; set; }
    }

    [Serializable]
    public class SimResultsXMLMeteoResults
    {
        /// <summary>
        /// Every ResultType member becomes an element holding a YearlyValue child and a
        /// MonthlyValues list. A null member is left out and reads back null.
        /// </summary>
        public ResultType EinstrahlungHor { get; set; }
        public ResultType Aussentemperatur { get; set; }
    }

    [Serializable]
    public class SimResultsXMLVerbrauchResults
    {
        public ResultType Eigenverbrauch { get; set; }
        public ResultType Verbrauch { get; set; }
        public ResultType VerbrauchGeregelt { get; set; }
        public ResultType Netzbezug { get; set; }
        public ResultType Netzeinspeisung { get; set; }
        public ResultType Solaredeckungsrate { get; set; }
        public ResultType Eigenverbrauchsanteil { get; set; }
        public ResultType DirekterEigenverbrauch { get; set; }
        public ResultType EinspeiseAbregelung { get; set; }
    }

    [Serializable]
    public class SimResultsXMLOffGridResults
    {
        public ResultType ClusterEnergyGiven { get; set; }
        public ResultType ClusterEnergyTaken { get; set; }
        public ResultType Zusatzgeneratorenergie { get; set; }
        public ResultType Brennstoffverbrauch { get; set; }
        public ResultType Systemswirkungsgrad { get; set; }
        public ResultType Systemverluste { get; set; }
        public ResultType PVGeneratorenergie_geregelt { get; set; }
        public ResultType PVGeneratorenergieAC { get; set; }
        public ResultType WrStandBy { get; set; }
        public ResultType SpezJahresErtrag { get; set; }
    }

    [Serializable]
    public class SimResultsXMLBatteryResult
    {
        public ResultType BatteryDischarge { get; set; }
        public ResultType BatteryGridCharge { get; set; }
        public ResultType BatteryPVCharge { get; set; }
        public ResultType Lebensdauer { get; set; }
        public ResultType Soc { get; set; }
        public ResultType Soc10 { get; set; }
        public ResultType Zyklenbelastung { get; set; }
    }

    [Serializable]
    public class SimResultsXMLPVModuleResult
    {
        public ResultType EinstrahlungGeneigt { get; set; }
        public ResultType EinstrahlungGeneigtOhneVerschattungUndReflexion { get; set; }
        public ResultType Modultemperatur { get; set; }
    }

    [Serializable]
    public class SimResultsXMLInverterResult
    {
        /// <summary>
        /// DCPower is a single text value, unlike the ResultType members next to it.
        /// </summary>
        public string DCPower { get; set; }
        public ResultType PVGeneratorenergieAC { get; set; }
        public ResultType WrStandBy { get; set; }
        public ResultType PR { get; set; }
        public ResultType SpezJahresErtrag { get; set; }
        public ResultType MeteoReflexion { get; set; }
        public ResultType MeteoGlobalAufModul { get; set; }
    }

    [Serializable]
    public class SimResultsXMLClusterResult
    {
        public ResultType SOC { get; set; }
        public ResultType Zyklenbelastung { get; set; }
        public ResultType LebensdauerBatterie { get; set; }
        public ResultType BatterieSchonbetrieb { get; set; }
    }

    [Serializable]
    public class SimResultsXMLEnergiebilanzResultsPVFeld
    {
        public ResultType EB_Meteo0_GlobalstrahlungHorizontal { get; set; }
        public ResultType EB_Meteo1_AbweichungVomStandardspektrum { get; set; }
        /// <summary>
        /// The element name carries the ä of the property name. XML names allow it, and the writer
        /// encodes it.
        /// </summary>
        public ResultType EB_Meteo2_Aufständerung { get; set; }
        public ResultType EB_Meteo3_Verschattung { get; set; }
        public ResultType EB_Meteo4_Reflexion { get; set; }
        public ResultType EB_Meteo5_GlobalstrahlungAufModul { get; set; }
    }

    [Serializable]
    public class SimResultsXMLEnergiebilanzResultsVerschaltung
    {
        public ResultType EB_PV0_PVGlobalstrahlung { get; set; }
        public ResultType EB_PV1_Verschmutzung { get; set; }
        public ResultType EB_PV2_STCKonversion { get; set; }
        public ResultType EB_PV3_PVNennenergie { get; set; }
        /// <summary>
        /// Both EB_PV4 entries have distinct property names, so they are written as two separate
        /// elements.
        /// </summary>
        public ResultType EB_PV4_3D_Modulabschattung { get; set; }
        public ResultType EB_PV4_Teillast { get; set; }
        public ResultType EB_PV5_Temperatur { get; set; }
        public ResultType EB_PV6_DiodenVerluste { get; set; }
        public ResultType EB_PV7_MismatchUser { get; set; }
        public ResultType EB_PV8_MismatchVerschaltung { get; set; }
        public ResultType EB_PV9_Stringverkabelung { get; set; }
        public ResultType EB_PV10_VerkabelungDC { get; set; }
        public ResultType EB_PV11_MoeglichePVEnergie { get; set; }
        public ResultType EB_PV12_AbregelungU { get; set; }
        public ResultType EB_PV13_AbregelungI { get; set; }
        public ResultType EB_PV14_AbregelungPDC { get; set; }
        public ResultType EB_PV15_AbregelungPAC { get; set; }
        public ResultType EB_PV16_MPPAnpassung { get; set; }
        public ResultType EB_PV17_ErzeugtePVEnergie { get; set; }
    }

    [Serializable]
    public class SimResultsXMLEnergiebilanzResultsWr
    {
        public ResultType EB_WR0_EingangsEnergie { get; set; }
        public ResultType EB_WR1_AbweichungUzuUnenn { get; set; }
        public ResultType EB_WR2_DCAC { get; set; }
        public ResultType EB_WR3_Eigenverbrauch { get; set; }
        /// <summary>
        /// Like the EB_PV4 pair, the two EB_WR3 members are separate elements that share a numeric
        /// prefix.
        /// </summary>
        public ResultType EB_WR3_ZusätzlicheAbregelung { get; set; }
        public ResultType EB_WR4_VerkabelungAC { get; set; }
        public ResultType EB_WR5_EingespeisteEnergie { get; set; }
    }

    /// <summary>
    /// MonthlyValues is written as a wrapper with one ValueType element per entry. The type does
    /// not fix how many entries there are, so readers should not rely on a fixed count.
    /// </summary>
    [Serializable]
    public class ResultType
    {
        public string YearlyValue { get; set; }
        public ValueType[] MonthlyValues { get; set; }
    }

    /// <summary>
    /// Inside QuareTix.PV.Serialization the simple name ValueType resolves to this class before
    /// System.ValueType. Code in this namespace that means the system type has to qualify it.
    /// </summary>
    [Serializable]
    public class ValueType
    {
        /// <summary>
        /// XmlText makes the string the element's own text, so each entry is written as
        /// &lt;ValueType&gt;text&lt;/ValueType&gt;.
        /// </summary>
        [XmlText]
        public string value { get; set; }
    }
}
