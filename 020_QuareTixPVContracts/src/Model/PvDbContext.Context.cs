using System.Data.EntityClient;
using System.Data.Objects;

namespace QuareTix.PV.Contracts.Model
{
    /// <summary>
    /// Constructors of the product database context (the generated half was absent). The model is
    /// EfModel.csdl/.ssdl/.msl, embedded in this assembly; the entity container is "PvDbContext".
    /// </summary>
    public partial class PvDbContext
    {
        public const string ContainerName = "PvDbContext";

        public PvDbContext(string connectionString)
            : base(connectionString, ContainerName)
        {
            this.ContextOptions.LazyLoadingEnabled = true;
        }

        public PvDbContext(EntityConnection connection)
            : base(connection, ContainerName)
        {
            this.ContextOptions.LazyLoadingEnabled = true;
        }
    }

    /// <summary>
    /// Constructor of the consumption-profile context (model ConsumptionModel.*, container "ConsumptionDbContext").
    /// </summary>
    public partial class ConsumptionDbContext
    {
        public const string ContainerName = "ConsumptionDbContext";

        public ConsumptionDbContext(string connectionString)
            : base(connectionString, ContainerName)
        {
            this.ContextOptions.LazyLoadingEnabled = true;
        }
    }

    /// <summary>
    /// Values of TariffConcept.Concept used by the tariff templates: feed-in (production) or
    /// base price (demand), demand charge, energy price.
    /// </summary>
    public enum Concepts
    {
        PV = 0,
        BasicPrice = 1,
        PvAc = 2
    }

    /// <summary>
    /// Values of Tariff.TypeOfCustomer (as QuareTix.PV.ViewModels.TypeOfCostumer).
    /// </summary>
    public static class DBConstants
    {
        public const int ResidentialCustomer = 0;
        public const int CommercialCustomer = 1;
    }
}
