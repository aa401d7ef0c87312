/*
 * Enumerates the two subpages shown under the PV field page.
 */
namespace QuareTix.PV.Main.GUI
{
	public enum PVFieldSubpages
	{
		Verschattung,
		Degradation
	}
}
