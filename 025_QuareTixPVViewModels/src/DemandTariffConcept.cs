/*
 * Lists the three demand tariff concepts, implicitly numbered 0, 1 and 2 in order.
 */
namespace QuareTix.PV.ViewModels
{
    public enum DemandTariffConcept
    {
        Base,
        Demand,
        Energy
    }
}
