/*
 * FluentValidation rules for the demand tariff edit view model: City_1 must not be null.
 */
using FluentValidation;
using QuareTix.PV.ViewModels;

namespace QuareTix.PV.Calculation
{
    public class DemandTariffValidator : AbstractValidator<DbDemandTarifEditViewModel>
    {
        public DemandTariffValidator()
        {
            RuleFor(p => p.City_1).NotNull();
        }
    }
}
