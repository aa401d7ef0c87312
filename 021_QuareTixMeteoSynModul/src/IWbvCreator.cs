/*
 * Builds data and a file for a location, with or without monthly values.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IWbvCreator
	{
		void CreateData( Location location );

		string CreateWbv( Location loc );

        string CreateWbv(LocationWithMonthlyValues loc);
	}
}
