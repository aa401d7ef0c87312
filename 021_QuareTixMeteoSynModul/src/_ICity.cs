/*
 * Contract for a named point with latitude and longitude.
 */
namespace QuareTix.MeteoSynModul
{


	public interface _ICity
	{
		#region Properties
		double Lat { get; set; }

		double Lon { get; set; }

		string Name { get; set; }

		#endregion Properties
	}
}
