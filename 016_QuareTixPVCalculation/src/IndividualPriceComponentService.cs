/*
 * Collects individual price components for a set of product IDs and groups them in a dictionary
 * keyed by product ID, each component mapped to IndividualPriceComponentsViewModel with
 * AutoMapper.
 */
namespace QuareTix.PV.Calculation
{
    using QuareTix.PV.Contracts;
    using QuareTix.PV.Contracts.Model;
    using QuareTix.PV.DB;
    using QuareTix.PV.ViewModels;
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using AutoMapper;

    public class IndividualPriceComponentService : IDisposable
    {
        public Dictionary<Guid, List<IndividualPriceComponentsViewModel>> GetAllForCalculation(List<Guid> idList)
        {
            var repository = new IndividualPriceComponentRepository();
            // Selects only components whose product ID appears in idList; products without
            // components get no key.
            var individualPriceComponents = repository.GetAll().Where(p => idList.Contains(p.Products.Product.ID));
            var individualPriceComponentsForCalculationList = new Dictionary<Guid, List<IndividualPriceComponentsViewModel>>();

            foreach (var individualPriceComponent in individualPriceComponents)
            {
                // The first component of a product creates that product's list; later components
                // are appended to it.
                if (!individualPriceComponentsForCalculationList.ContainsKey(individualPriceComponent.Products.Product.ID))
                {
                    individualPriceComponentsForCalculationList.Add(individualPriceComponent.Products.Product.ID, new List<IndividualPriceComponentsViewModel>());
                }

                // The mapping is registered again for every component before it is mapped.
                Mapper.CreateMap<IndividualPriceComponents, IndividualPriceComponentsViewModel>();

                individualPriceComponentsForCalculationList[individualPriceComponent.Products.Product.ID].Add(
                    Mapper.Map<IndividualPriceComponents, IndividualPriceComponentsViewModel>(individualPriceComponent));
            }

            return individualPriceComponentsForCalculationList;
        }

        public void Dispose()
        {
        }
    }
}
