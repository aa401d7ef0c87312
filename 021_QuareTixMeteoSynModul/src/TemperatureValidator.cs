/*
 * Checks that one temperature reading lies in -50 to 50 inclusive and returns true when it does
 * not.
 */
namespace QuareTix.MeteoSynModul
{
    public class TemperatureValidator : BaseValidation
    {
        public bool PerformValidation(double temperature)
        {
            // Clears results from any earlier call, so only this reading decides the return value.
            Validate().Reset();
            Validate()
                .That(temperature, "Temperature")
                .IsNotLessThan(-50d)
                .IsNotGreaterThan(50d);
            return HasValidationViolations();
        }
    }
}
