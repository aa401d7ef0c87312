/*
 * Enumerates the product categories of the off-grid economy code: inverters, batteries, generators
 * and modules.
 */
namespace QuareTix.PV.Main.EconomyOffGrid
{
	public enum TypeOfProduct
	{
		Solarwechselrichter,
		Batteriewechselrichter,
		Batterie,
		Zusatzgenerator,
		PvModule
	}
}
