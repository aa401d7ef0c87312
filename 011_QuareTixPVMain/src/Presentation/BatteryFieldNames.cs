namespace QuareTix.PV.Main.Presentation
{
    /// <summary>
    /// Names of the battery (inverter) datasheet fields whose captions and units the report reads from a product's field list
    /// (ProductFieldInfo.FieldName). The product libraries hold those field names hidden (opaque
    /// placeholders), so a lookup by these names finds no field.
    /// </summary>
    public static class BatteryFieldNames
    {
        public const string AvailableField = "AvailableField";
        public const string WithTransformerField = "WithTransformerField";
    }
}
