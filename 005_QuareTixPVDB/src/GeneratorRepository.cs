/*
 * Sets up Products_Generator data access. The repository adds the names RefName returns for Fuels
 * and GeneratorFuelConsumptions to the inherited IncludesDictionary. The specification builds a
 * predicate that selects the generator whose ID equals ProductID.
 */
using System;
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB
{
    public class GeneratorRepository : ProductRepository
    {
        public GeneratorRepository(QuareTix.PV.Contracts.Model.IMainModuleContext context)
            : base(context)
        {
            IncludesDictionary.Add(RefName<Products_Generator>(p => p.Fuels));
            IncludesDictionary.Add(RefName<Products_Generator>(p => p.GeneratorFuelConsumptions));
        }
    }

    // specification for overall result. This will be handed to the 'front end' query provider
    public class GeneratorSpecification : QuareTix.PV.Contracts.ISpecification<Products_Generator>
    {
        public Guid ProductID { get; set; }
        public Expression<Func<Products_Generator, bool>> SatisfiedBy()
        {
            Specification<Products_Generator> genSpec;

            genSpec = new TrueSpecification<Products_Generator>();

            // The lambda captures this, so ProductID is read when the returned expression is
            // evaluated, not when SatisfiedBy is called.
            Specification<Products_Generator> spec = genSpec & (Specification<Products_Generator>)new DirectSpecification<Products_Generator>
                (m => m.ID.Equals(this.ProductID));

            return spec.SatisfiedBy();
        }
    }
}
