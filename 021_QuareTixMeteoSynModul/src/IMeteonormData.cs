/*
 * Read-only Meteonorm summary: error code and message, G and T means, and the G year range.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IMeteonormData
	{
		double ErrorCode { get; }

		string ErrorMessage { get; }

		int GEndYear { get; }

		double GMean { get; }

		int GStartYear { get; }

		double TMean { get; }
	}
}
