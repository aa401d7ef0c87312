namespace QuareTix.MeteoSynModul
{
    /// <summary>
    /// Gives the controls of a form the program's colours and map address (GuiConfigurator).
    /// </summary>
    public interface IGuiConfigurator
    {
    }
}
