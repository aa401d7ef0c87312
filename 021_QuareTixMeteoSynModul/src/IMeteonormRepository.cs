/*
 * Supplies Meteonorm hourly climate data for a location or for measured monthly values. It also
 * gives a time zone, an empty MeteonormHours and two source labels.
 */
namespace QuareTix.MeteoSynModul
{
	public interface IMeteonormRepository
	{
		#region Properties

		string DSource { get; }
		string DSourceInterpoliert { get; }

		#endregion Properties

		#region Methods

		double CalcTZone( Location location );

		MeteonormHours GetHourlyClimateData( Location location );

		MeteonormHours GetHourlyClimateDataForMeasuredData( LocationWithMonthlyValues loc );

		MeteonormHours InitializeMeteonormHours();

		#endregion Methods
	}
}
