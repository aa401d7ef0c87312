/*
 * Copies each path held by ConfigInfo onto the given EconomyPersistierung, one property per path,
 * overwriting earlier values; the argument must be non-null, or the first assignment throws.
 */
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.ProgramConfiguration;

namespace EconomyConfiguration
{
	internal class EconomyPathInitializer
	{
		public static void SetPaths(EconomyPersistierung economy)
		{
			economy.DBDir = ConfigInfo.DbUserDir;
			economy.Helpfile = ConfigInfo.HelpPath;
			economy.RootDir = ConfigInfo.StartUpDir;
			economy.ConfigDir = ConfigInfo.AlsavexConfigPath;
			economy.IniFileName = ConfigInfo.IniPath;
			economy.ProjectDir = ConfigInfo.UserProjectsDir;
			economy.TempDir = ConfigInfo.TempDir;
		}
	}
}
