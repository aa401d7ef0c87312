namespace QuareTix.PV.Main.Presentation
{
    /// <summary>
    /// Names of the inverter matching fields whose captions and units the report reads from a product's field list
    /// (ProductFieldInfo.FieldName). The product libraries hold those field names hidden (opaque
    /// placeholders), so a lookup by these names finds no field.
    /// </summary>
    public static class InverterFieldNames
    {
        public const string MatchingEtaMpp100 = "MatchingEtaMpp100";
        public const string MatchingEtaMpp20 = "MatchingEtaMpp20";
        public const string NumberOfMpPs = "NumberOfMpPs";
    }
}
