/*
 * Enumerates update outcomes with explicit codes; zero means the database is already up to date.
 */
namespace QuareTix.PV.Main.Updater
{
	public enum UpdateResult
	{
		UD_ABORT = 5,
		UD_CANCEL = 1,
		UD_DATABASE_IS_UPTODATE = 0,
		UD_INSTALL = 2,
		UD_NoInternetConnection = 3,
		UD_NoServerConnection = 4
	}
}
