namespace QuareTix.MeteoSyn
{
	/// <summary>
	/// Source of hourly climate data for a location (the generator of part 001).
	/// </summary>
	internal interface IMeteonormRepository
	{
		string DSource { get; }

		string DSourceInterpoliert { get; }

		double CalcTZone(Location location);

		MeteonormHours GetHourlyClimateData(Location location);

		MeteonormHours GetHourlyClimateDataForMeasuredData(LocationWithMonthlyValues loc);

		MeteonormHours InitializeMeteonormHours();
	}

	/// <summary>
	/// Units of monthly irradiation values; the converter's base unit is Wh_m2.
	/// </summary>
	public enum IrradiationUnit
	{
		Wh_m2,
		Whd_m2,
		kWhd_m2,
		kJd_m2,
		MJ_m2,
		W_m2
	}

	/// <summary>
	/// Units of monthly temperatures; DefaultValue999 stands for "no input".
	/// </summary>
	public enum TemperatureUnit
	{
		DefaultValue999,
		Celsius,
		Fahrenheit
	}
}
