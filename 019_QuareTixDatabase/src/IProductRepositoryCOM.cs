using QuareTix.Database.Interfaces;

namespace QuareTix.Database
{
    /// <summary>
    /// A COM repository object that hands out the .NET repository behind it (MarshallerCOM).
    /// </summary>
    public interface IProductRepositoryCOM
    {
        IProductRepository GetRepository();
    }
}
