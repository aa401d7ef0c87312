/*
 * Checks that twelve monthly irradiation values are not negative, then runs a LocationValidator on
 * the embedded location. Its failures are copied into this instance, so the messages and counts
 * cover both parts.
 */
namespace QuareTix.MeteoSynModul
{
    public class MonthlyValuesValidator : BaseValidation
    {
        public bool PerformValidation(LocationWithMonthlyValues locationWithMonthlyValues)
        {
            Validate().Reset();
            for (var index = 0; index < 12; index++)
            {
                // Entries equal to -999 are skipped. G must hold at least 12 entries, or the
                // indexing throws.
                if (locationWithMonthlyValues.G[index].CompareTo(-999d) != 0)
                {
                    // The index is zero-based, so the first month is reported as month 0.
                    Validate().That(locationWithMonthlyValues.G[index],
                                    $"irradiation in month {index}")
                              .IsNotLessThan(0d);
                }
            }
            var locationValidator = new LocationValidator();
            locationValidator.PerformValidation(locationWithMonthlyValues.location);
            foreach (var violation in locationValidator.Violations())
                ValidatorResults.Add(violation);
            return HasValidationViolations() || locationValidator.HasValidationViolations();
        }
    }
}
