/*
 * Builds a query predicate that matches a bidirectional inventory product by its ID.
 */
using System;
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB
{
  public class BatterieInvSpecification : Specification<Products_PVInvBidirectional>
  {
    #region Public Properties
    public Guid ProductID { get; set; }
    #endregion

    public override Expression<Func<Products_PVInvBidirectional, bool>> SatisfiedBy()
    {
      // The ID check is ANDed onto a TrueSpecification. The lambda captures this, so ProductID is
      // read when the expression is evaluated, not when it is built.
      Specification<Products_PVInvBidirectional> spec = new TrueSpecification<Products_PVInvBidirectional>() &
          //Guid spec
          new DirectSpecification<Products_PVInvBidirectional>(p => p.ID.Equals(this.ProductID))
          ;
      return spec.SatisfiedBy();
    }
  }
}
