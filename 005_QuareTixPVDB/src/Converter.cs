/*
 * Converts values through the TypeDescriptor converter of the target type, and lets callers attach
 * a custom converter to a type so later conversions use it.
 */
using System;
using System.ComponentModel;

namespace QuareTix.PV.DB
{
  public static class Converter
  {
    public static T ChangeType<T>(object value)
    {
        var tc = TypeDescriptor.GetConverter(typeof(T));
        return (T)tc.ConvertFrom(value);
    }

    public static void RegisterTypeConverter<T, TC>() where TC : TypeConverter
    {
      TypeDescriptor.AddAttributes(typeof(T), new TypeConverterAttribute(typeof(TC)));
    }
  }
}
