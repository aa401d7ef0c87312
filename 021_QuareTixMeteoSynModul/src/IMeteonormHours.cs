/*
 * Hourly Meteonorm result. It gives the F, G, H and T values by index plus means, year range,
 * altitude, time zone and error details. It is loaded through SetMn7Hours.
 */
namespace QuareTix.MeteoSynModul
{
	using static mnd_70.mnd_class1;

	public interface IMeteonormHours
	{
		int Alt { get; }

		double ErrorCode { get; }

		string ErrorMessage { get; }

		double F( int i );

		int GEndYear { get; }

		double G( int i );

		double GMean { get; }

		int GStartYear { get; }

		double H( int i );

		void SetMn7Hours( f8763_4s mn7Data );

		double T( int i );

		double TMean { get; }

		double TZone { get; }
	}
}
