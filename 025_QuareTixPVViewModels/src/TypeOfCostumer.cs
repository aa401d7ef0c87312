/*
 * Tells residential customers (0) from commercial ones, which implicitly take 1.
 */
namespace QuareTix.PV.ViewModels
{
    public enum TypeOfCostumer
    {
        Residential = 0,
        Commercial
    }
}
