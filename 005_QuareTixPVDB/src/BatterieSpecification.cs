/*
 * Builds a query predicate that selects the battery product whose ID equals ProductID.
 */
using System;
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;

namespace QuareTix.PV.DB
{
  public class BatterieSpecification : Specification<Products_PVBattery>
  {
    #region Public Properties
    public Guid ProductID { get; set; }
    #endregion

    public override Expression<Func<Products_PVBattery, bool>> SatisfiedBy()
    {
      // The ID check is ANDed onto a TrueSpecification, and SatisfiedBy below turns the pair into
      // one expression.
      Specification<Products_PVBattery> spec = new TrueSpecification<Products_PVBattery>() &
          //Guid spec
          new DirectSpecification<Products_PVBattery>(p => p.ID.Equals(this.ProductID))
          ; 
      return spec.SatisfiedBy();

    }
  }
}
