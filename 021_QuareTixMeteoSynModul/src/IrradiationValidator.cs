/*
 * Checks that one irradiation reading lies in 0 to 1000 inclusive and returns true when it does
 * not.
 */
namespace QuareTix.MeteoSynModul
{
    public class IrradiationValidator : BaseValidation
    {
        public bool PerformValidation(double irradiation)
        {
            Validate().Reset();
            Validate()
                .That(irradiation, "Irradiation")
                .IsNotLessThan(0d)
                .IsNotGreaterThan(1000d);
            return HasValidationViolations();
        }
    }
}
