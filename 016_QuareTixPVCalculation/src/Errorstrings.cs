/*
 * Supplies message texts for checks, plus per-property descriptions and units that are read by
 * reflection from the product attribute on an entity's runtime type. Err4 to Err8 are fixed
 * literals, while the other static properties read the Resource value again on every access. The
 * two lookup methods need the entity passed to the constructor and give an empty string when its
 * class has no attribute.
 */
using System.Linq;
using System.Reflection;
using QuareTix.PV.Contracts;
using QuareTix.PV.Calculation.Properties;

namespace QuareTix.PV.Calculation
{
	public class Errorstrings
	{
		/// <summary>
		/// The entity whose runtime type is searched by reflection; it is set once in the
		/// constructor and never replaced.
		/// </summary>
		private readonly object _entity;

		public static string Err4 => "Fehler im STC Punkt: MPP-Spannung [ERR-4]";

		public static string Err5 => "Fehler im Teillastpunkt: Uoc [ERR-5]";

		public static string Err6 => "Fehler im Teillastpunkt: Isc [ERR-6]";

		public static string Err7 => "Fehler im Teillastpunkt: Umpp [ERR-7]";

		public static string Err8 => "Fehler im Teillastpunkt: Impp [ERR-8]";

		public static string FuellFaktor => Resource.RS_Fuellfaktor;

		public static string TeilFuellFaktor => Resource.RS_Fuellfaktor_bei_Teillast;

		public static string Teillastwerte => Resource.RS_Teillastwerte_Aus_den_STC_Werten;

		public static string UeberprufenEuro => Resource.RS_UeberprufenEuro;

		public static string UeberprufenMax => Resource.RS_UeberprufenMax;

		public static string UeberprufenMin => Resource.RS_UeberprufenMin;

		public static string UeberprufenMinMax => Resource.RS_UeberprufenMinMax;

		public Errorstrings(object entity)
		{
			_entity = entity;
		}

		/// <summary>
		/// Looks up the description of a property through the field info of the product attribute
		/// of the entity's class; empty when the class has none.
		/// </summary>
		public string GetDescription(string propertyname)
		{
			var alsavexProduct3Attribute = getAlsavexProductAttribute();
			if (alsavexProduct3Attribute == null)
			{
				return string.Empty;
			}
			// pi is null when the type has no public property of that name, and reading pi.Name
			// then throws; First throws when no field info entry has that name.
			var pi = _entity.GetType().GetProperty(propertyname);
			var fieldInfo = alsavexProduct3Attribute.GetFieldInfo();
			var source = from p in fieldInfo
				where p.FieldName.Equals(pi.Name)
				select p;
			var fieldDescription = (from a in source
				select a).First();
			return fieldDescription.FieldDescription;
		}

		/// <summary>
		/// The product attribute of the entity's class, or null when the class has none.
		/// </summary>
		private AlsavexProduct3Attribute getAlsavexProductAttribute()
		{
			return (AlsavexProduct3Attribute)System.Attribute.GetCustomAttribute(_entity.GetType(), typeof(AlsavexProduct3Attribute));
		}

		/// <summary>
		/// Same lookup as GetDescription, but it returns the unit of the first entry whose
		/// FieldName matches the property name.
		/// </summary>
		public string GetUnit(string propertyname)
		{
			var alsavexProduct3Attribute = getAlsavexProductAttribute();
			if (alsavexProduct3Attribute == null)
			{
				return string.Empty;
			}
			var fieldInfo = alsavexProduct3Attribute.GetFieldInfo();
			var pi = _entity.GetType().GetProperty(propertyname);
			var source = from p in fieldInfo
				where p.FieldName.Equals(pi.Name)
				select p;
			var fieldInfo2 = (from a in source
				select a).First();
			return fieldInfo2.FieldUnit;
		}
	}
}
