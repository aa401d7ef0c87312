/*
 * Lists the kinds of tariff; the data contract has an empty namespace, and each member serializes
 * under its own name.
 */
using System.Runtime.Serialization;

namespace QuareTix.PV.Main.EconomyPVSOL
{
	[DataContract(Name="TariffType", Namespace="")]
	public enum TariffType
	{
		[EnumMember]
		FeedIn,
		[EnumMember]
		Consumption,
		[EnumMember]
		Generation,
		[EnumMember]
		Base,
		[EnumMember]
		Demand,
		[EnumMember]
		Energy
	}
}
