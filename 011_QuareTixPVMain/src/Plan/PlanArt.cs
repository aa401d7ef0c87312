/*
 * Enumerates the kinds of plan that can be drawn, including a reduced schema.
 */
namespace QuareTix.PV.Main.Plan
{
	public enum PlanArt
	{
		Schaltplan,
		Schema,
		Kabelseite,
		ReducedSchema
	}
}
