/*
 * Builds a filter that matches the PV module whose ID equals ProductId, by ANDing an always-true
 * base with one ID test.
 */
using System;
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB
{
    public class PvModuleSpecification : ISpecification<Products_PVModule>
    {

        public Guid ProductId { get; set; }
        public Expression<Func<Products_PVModule, bool>> SatisfiedBy()
        {
            Specification<Products_PVModule> spec;
            spec = new TrueSpecification<Products_PVModule>();
            // The lambda captures this, so ProductId is read when the expression is evaluated.
            spec &= new DirectSpecification<Products_PVModule>(pv => pv.ID.Equals(ProductId));
            return spec.SatisfiedBy();
        }
    }
}
