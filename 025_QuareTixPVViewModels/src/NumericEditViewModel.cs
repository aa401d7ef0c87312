/*
 * Carries the settings for editing one numeric field (bounds, name, description, mask, scale
 * factor, value type and unit) with no checks of its own.
 */
namespace QuareTix.PV.ViewModels
{
    using System;

    public class NumericEditViewModel
    {
        public float Max { get; set; }
        public string FieldName { get; set; }
        public float Min { get; set; }
        public string FieldDescriptionWithUnit { get; set; }
        public string FieldMask { get; set; }
        public float FieldFactor { get; set; }
        public Type FieldType { get; set; }
        public string Unit { get; set; }
    }
}
