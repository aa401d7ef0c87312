/*
 * Checks a location's fields against fixed bounds after clearing earlier results, and returns true
 * when any check fails.
 */
namespace QuareTix.MeteoSynModul
{
    public class LocationValidator : BaseValidation
    {
        public bool PerformValidation(Location location)
        {
            // Without this reset, a reused instance would keep results from earlier locations and
            // report old violations.
            Validate().Reset();
            Validate().That(location.Alt, "Altitude")
                      .IsNotGreaterThan(10000d)
                      .IsNotLessThan(-100d);
            Validate().That(location.Lon, "Longitude")
                      .IsNotGreaterThan(180d)
                      .IsNotLessThan(-180d);
            Validate().That(location.Lat, "Latitude")
                      .IsNotMinMaxValue(-90d, 90d);
            // A null name fails the first check, and the length check skips null, so a null name
            // gives only one message.
            Validate().That(location.Name, "Name")
                      .IsNotEmptyOrNull()
                      .IsNotLongerThan(55);
            Validate().That(location.GStart, "G Start")
                      .IsNotLessThan(0)
                      .IsNotGreaterThan(2050);
            // The lower bound is the start value, so an end before its start fails and equal
            // values pass.
            Validate().That(location.GEnd, "G End")
                      .IsNotLessThan(location.GStart)
                      .IsNotGreaterThan(2050);
            Validate().That(location.TStart, "T Start")
                      .IsNotLessThan(0)
                      .IsNotGreaterThan(2050);
            Validate().That(location.TEnd, "T End")
                      .IsNotLessThan(location.TStart)
                      .IsNotGreaterThan(2050);
            return HasValidationViolations();
        }
    }
}
