/*
 * Lets code that uses TypeConverter turn text into System.Version and back. Strings are trimmed
 * and then parsed by the Version constructor, and Version values become text through ToString. Any
 * other source or target type goes to the TypeConverter base. Strings holds one fixed message
 * text.
 */
using System;
using System.ComponentModel;
using System.Globalization;

namespace QuareTix.PV.DB
{
    /// <summary>Converts between System.Version and its text ("3.5.0.1"), for Converter.ChangeType.</summary>
    public class VersionConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            var text = value as string;
            return text != null ? new Version(text.Trim()) : base.ConvertFrom(context, culture, value);
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            return destinationType == typeof(string) && value is Version ? value.ToString() : base.ConvertTo(context, culture, value, destinationType);
        }
    }

    /// <summary>Message texts of the expression helpers.</summary>
    internal static class Strings
    {
        internal const string only_supports_static_methods = "Only member accesses and static method calls are supported in an include path.";
    }
}
