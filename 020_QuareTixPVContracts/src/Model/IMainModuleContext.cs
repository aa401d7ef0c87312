/*
 * Defines the main module's data context as a contract: queryable entity sets for products,
 * countries, tariffs, states, utility companies and tariff concepts, plus tariff factories,
 * deletion and saving.
 */
namespace QuareTix.PV.Contracts.Model {
    using System;
    using System.ServiceModel;
    using System.Data.Objects;

    public interface IMainModuleContext : IQueryableContext { 
        
        IObjectSet<Product> Products
        {
            get;
        }

        IObjectSet<Country> CountrySet
        {
            get;
        }

        IObjectSet<Tariff> Tariffs
        {
            get;
        }

        IObjectSet<State> States
        {
            get;
        }

        IObjectSet<UtilityCompany> UtilityCompanies
        {
            get;
        }

        IObjectSet<TariffConcept> TariffConcepts 
        {
            get;
        }

        /// <summary>
        /// Both tariff factories take a Guid and return a Tariff; how the demand and production
        /// variants differ is left to the implementation.
        /// </summary>
        QuareTix.PV.Contracts.Model.Tariff NewDemandTarif(Guid id);

        QuareTix.PV.Contracts.Model.Tariff NewProductionTarif(Guid id);

        int SaveChanges();

        /// <summary>
        /// Takes a plain object, so one method serves entities from every set declared here.
        /// </summary>
        void DeleteObject(object obj);
    }
}
