/*
 * Reads and writes the selected country and location, and records whether the last selection
 * succeeded.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IMeteoSynApi
	{
		string GetSelectedCountry();

		string GetSelectedLocation();

		void SetLastSelectionFalse();

		void SetLastSelectionOk();

		void SetSelectedCountry( Location location );

		void WriteSelectedLocation( Location location );
	}
}
