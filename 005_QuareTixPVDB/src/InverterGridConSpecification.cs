/*
 * Builds a filter that matches the inverter whose ID equals ProductID, by ANDing an always-true
 * base with one ID test.
 */
using System;
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.DB
{
public class InverterGridConSpecification : ISpecification<Products_PVInvGridConn>
{

    public Guid ProductID { get; set; }

    public Expression<Func<Products_PVInvGridConn, bool>> SatisfiedBy()
    {
        Specification<Products_PVInvGridConn> spec;
        spec = new TrueSpecification<Products_PVInvGridConn>();
        // The lambda captures this, so ProductID is read when the expression is evaluated.
        spec &= new DirectSpecification<Products_PVInvGridConn>(invG => invG.ID.Equals(this.ProductID));
        return spec.SatisfiedBy();
    }
}
}
