/*
 * Holds the string keys for product datasheet fields, with Inv* keys for inverters and Mod* keys
 * for PV modules, in alphabetical order. Each value is spelled exactly like its identifier, so the
 * key text and the constant name always match. Because these are const, their values are compiled
 * into each assembly that uses them, so a changed value reaches other assemblies only when they
 * are rebuilt.
 */
namespace QuareTix.PV.Main.Presentation
{
    /// <summary>
    /// Names of the inverter (Inv*) and PV module (Mod*) datasheet fields whose captions and units the report reads from a product's field list
    /// (ProductFieldInfo.FieldName). The product libraries hold those field names hidden (opaque
    /// placeholders), so a lookup by these names finds no field.
    /// </summary>
    public static class ProductManagerFieldNames
    {
        /// <summary>
        /// Same text as BatteryFieldNames.AvailableField, so the two constants compare equal and
        /// stand for the same field name.
        /// </summary>
        public const string AvailableField = "AvailableField";
        public const string InvChangeOfEta = "InvChangeOfEta";
        public const string InvDcInputCount = "InvDcInputCount";
        public const string InvDcPowerRating = "InvDcPowerRating";
        public const string InvFeedInFrom = "InvFeedInFrom";
        public const string InvMaxAcPower = "InvMaxAcPower";
        public const string InvMaxCurrentDc = "InvMaxCurrentDc";
        /// <summary>
        /// The per-MPP limits (InvMaxCurrentPerMpp, InvMaxPowerPerMpp) are separate strings from
        /// the whole-inverter limits InvMaxCurrentDc and InvMaxDcPower.
        /// </summary>
        public const string InvMaxCurrentPerMpp = "InvMaxCurrentPerMpp";
        public const string InvMaxDcPower = "InvMaxDcPower";
        public const string InvMaxInputVoltageDc = "InvMaxInputVoltageDc";
        public const string InvMaxPowerPerMpp = "InvMaxPowerPerMpp";
        public const string InvNightConsumption = "InvNightConsumption";
        public const string InvNominalVoltageDc = "InvNominalVoltageDc";
        public const string InvNumberOfPhases = "InvNumberOfPhases";
        public const string InvSeheinLeistring = "InvSeheinLeistring";
        public const string InvStandbyConsumption = "InvStandbyConsumption";
        /// <summary>
        /// The value is the key, so any change of spelling or letter case here changes the text
        /// that is matched, not just the identifier.
        /// </summary>
        public const string InvUMppMax = "InvUMppMax";
        public const string InvUMppMin = "InvUMppMin";
        public const string ModAlphaAbsorption = "ModAlphaAbsorption";
        public const string ModC1 = "ModC1";
        public const string ModC2 = "ModC2";
        public const string ModCellCount = "ModCellCount";
        public const string ModCellType = "ModCellType";
        public const string ModCsiAmCsvMod = "ModCsiAmCsvMod";
        public const string ModCsiAmCsvReal = "ModCsiAmCsvReal";
        public const string ModCurrentCoefficient = "ModCurrentCoefficient";
        public const string ModDepthOfPanel = "ModDepthOfPanel";
        public const string ModDesCap = "ModDesCap";
        public const string ModDiodeCount = "ModDiodeCount";
        public const string ModFramed = "ModFramed";
        /// <summary>
        /// Named like the module's G2 value, which ModulUndElementCalculator pairs with Umpp2 to
        /// scale the MPP voltage logarithmically with irradiance.
        /// </summary>
        public const string ModG2 = "ModG2";
        public const string ModHeight = "ModHeight";
        public const string ModIam = "ModIam";
        public const string ModImpp2 = "ModImpp2";
        public const string ModIph = "ModIph";
        public const string ModIsc2 = "ModIsc2";
        public const string ModMaxPower = "ModMaxPower";
        public const string ModMaxSysVoltage = "ModMaxSysVoltage";
        public const string ModMppCurrent = "ModMppCurrent";
        public const string ModMppVoltage = "ModMppVoltage";
        public const string ModOnlyTransformerInverter = "ModOnlyTransformerInverter";
        public const string ModOpenCircuitVoltage = "ModOpenCircuitVoltage";
        public const string ModOutputpowerCoefficient = "ModOutputpowerCoefficient";
        public const string ModReflectivityEmission = "ModReflectivityEmission";
        public const string ModRp = "ModRp";
        public const string ModRs = "ModRs";
        public const string ModShortCircuitCurrent = "ModShortCircuitCurrent";
        public const string ModTolerenceRangeOfMaxPower = "ModTolerenceRangeOfMaxPower";
        public const string ModUmpp2 = "ModUmpp2";
        public const string ModUoc2 = "ModUoc2";
        /// <summary>
        /// Named like the module's VoltageCoefficient, which ModulUndElementCalculator reads in
        /// mV/K and divides by 1000 to shift the voltage per kelvin away from 25 °C.
        /// </summary>
        public const string ModVoltageCoefficient = "ModVoltageCoefficient";
        public const string ModWeight = "ModWeight";
        public const string ModWidth = "ModWidth";
        public const string ModWidthOfFrame = "ModWidthOfFrame";
    }
}
