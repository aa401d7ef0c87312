/*
 * Declares the repository contract that supplies MeteonormHours hourly climate data for a
 * location, for a WMO identifier with a short start and end, or for measured or monthly values.
 */
using NHibernate;
using Rhino.Commons;

namespace QuareTix.MeteoSynModul
{
    public interface IMeteoSynRepository
    {
        MeteonormHours InitializeMeteonormHours();
        MeteonormHours GetHourlyClimateData(ILocation location);
        double CalcTZone(ILocation location);
        MeteonormHours GetHourlyClimateDataForWmo(string wmo, short start, short end);
        MeteonormHours GetHourlyClimateDataForMeasuredData(ILocation loc, IMeasuredData data);
        MeteonormHours GetHourlyClimateDataForMeasuredData(LocationWithMonthlyValues loc);
        string GetMndData();
    }
}
