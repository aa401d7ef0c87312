/*
 * Enumerates the response detail levels, numbered one to four and serialized as the lowercase
 * strings short through full.
 */
using System.Runtime.Serialization;

namespace QuareTix.PV.Main.Project
{
	[DataContract]
	public enum GeoStyle
	{
		[EnumMember(Value="short")]
		Short = 1,
		[EnumMember(Value="medium")]
		Medium = 2,
		[EnumMember(Value="long")]
		Long = 3,
		[EnumMember(Value="full")]
		Full = 4
	}
}
