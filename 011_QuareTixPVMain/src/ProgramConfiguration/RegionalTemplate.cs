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
		POL,
		One_Phase_DE,
		Iran,
		Greece,
		India
	}
}
