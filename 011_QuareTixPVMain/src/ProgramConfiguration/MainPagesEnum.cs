/*
 * Lists the main workflow pages by control name, from the welcome picture through to the
 * presentation; the members take the default values zero to fifteen in declaration order.
 */
namespace QuareTix.PV.Main.ProgramConfiguration
{
	public enum MainPagesEnum
	{
		ucWelcomePicture,
		ucSystem,
		ucProject,
		ucVerbrauch,
		uc3DVisualization,
		ucPvField,
		ucInverters,
		ucCable,
		ucPlan,
		ucZusatzgenerator,
		ucClusters,
		ucBatterySystem,
		ucEconomy,
		ucEconomyOffGrid,
		ucResults,
		ucPresentation
	}
}
