using QuareTix.PV.Main.EconomyOffGrid.Products;

namespace QuareTix.PV.Main.EconomyOffGrid
{
    /// <summary>
    /// Off-grid economy after a simulation: the component list with prices and service lives is
    /// rebuilt from the current configuration and the new simulation results (battery lifetimes),
    /// from which the model computes total and specific costs.
    /// </summary>
    public class EconomyOffGridController
    {
        public void Calculation(EconomyOffGridModel model)
        {
            new OffGridProductPriceCollector().UpdateProducts(model);
        }
    }
}
