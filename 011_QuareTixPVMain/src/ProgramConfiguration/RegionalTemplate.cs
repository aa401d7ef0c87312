/*
 * Enumerates the regional templates: one general template plus seven country codes.
 */
namespace QuareTix.PV.Main.ProgramConfiguration
{
	public enum RegionalTemplate
	{
		General,
		DEU,
		USA,
		GBR,
		ITA,
		AUT,
		CHE,
		POL
	}
}
