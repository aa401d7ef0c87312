/*
 * Plain holder for the caption, name and unit of one field, stored as strings.
 */
namespace QuareTix.PV.Calculation
{
	public class FieldDescription
	{
		public string FieldCaption { get; set; }

		public string FieldName { get; set; }

		public string Unit { get; set; }
	}
}
