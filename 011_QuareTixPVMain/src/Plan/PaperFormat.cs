/*
 * Enumerates the two paper formats, A4 and A3, in the plan namespace.
 */
namespace QuareTix.PV.Main.Plan
{
	public enum PaperFormat
	{
		A4,
		A3
	}
}
