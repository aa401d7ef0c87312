/*
 * Enumerates the unit systems US, USmetric and PVexpress.
 */
namespace QuareTix.PV.Main.Units
{
	public enum UnitEnum
	{
		US,
		USmetric,
		PVexpress
	}
}
