/*
 * Enumerates the settings groups: user data, program configuration, region configuration and
 * reset.
 */
namespace QuareTix.PV.Main.GUI
{
	public enum SettingsGroup
	{
		UserData,
		ProgramConfig,
		RegionConfig,
		Reset
	}
}
