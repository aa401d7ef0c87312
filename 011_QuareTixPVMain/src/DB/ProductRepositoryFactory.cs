/*
 * Builds a ProductRepository3 for product type T by looking up the type's product type ID, loading
 * constraints from the XML at the configured constraints path, and combining them with a new
 * Favorites and a PvDbContext resolved from the IoC container.
 */
using System.Runtime.CompilerServices;

using QuareTix.PV.Contracts.Model;
using QuareTix.PV.DB.Version20;
using QuareTix.PV.IoC;
using Product = QuareTix.PV.Contracts.Model.Product;


namespace QuareTix.PV.Main.DB
{
    public class ProductRepositoryFactory
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static ProductRepository3<T> GetRepositoryForProductType<T>() where T : Product, new()
        {
            var id = ProductTypeInfo.ProductTypeIDForType(typeof(T));
            var srl = new QuareTix.PV.Main.ProgramConfiguration.ConstraintSerializer();
            // The constraint XML is read and deserialized again on every call, with nothing cached
            // between calls.
            var configxml = ProgramConfiguration.ConfigInfo.GetConfigXml(ProgramConfiguration.ConfigInfo.ConstraintsPath);
            var constraints = srl.Load(configxml);
            var repo = new ProductRepository3<T>(new Favorites(), IoCFactory.Resolve<PvDbContext>(), id, constraints);
            return repo;
        }

    }
}
