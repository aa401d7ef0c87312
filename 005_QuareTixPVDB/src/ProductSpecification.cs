using System;
using System.Linq.Expressions;
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Contracts;
using System.Data.SqlClient;
using System.Collections.Generic;

namespace QuareTix.PV.DB
{
public class ProductSpecification : ISpecification<Product>
{
    /// <summary>
    /// Property to pass additional business logic to the specification. 
    /// The logic is combined with the commmon logic of the specification.
    /// </summary>
    public Expression<Func<Product, bool>> AdditionalBusinessLogic { get; set; }

    /// <summary>
    /// Id of the company that provides the OEM
    /// </summary>
    public Guid CompGuid { get; set; }

    /// <summary>
    /// Favorites Wrapper class to query the Favorites of the company
    /// </summary>
    public IFavorites Favorites { get; set; }

    /// <summary>
    /// Filsters only the Products that are contained in the FavoriteCollection
    /// </summary>
    public bool OnlyFavorites { get; set; }

    /// <summary>
    /// Filters only the Products that are user defined
    /// </summary>
    public bool OnlyUserdefined { get; set; }

    /// <summary>
    /// Type of the product what we are loooking for
    /// </summary>
    public Guid ProductTypeID { get; set; }

    /// <summary>
    /// Additional paramter that is used to find one special product in search
    /// </summary>
    public Guid SearchID { get; set; }

    /// <summary>
    /// Flag that indiczates whether products that has the flag Available should be returned.
    /// </summary>
    public bool WithNotAvailableProducts { get; set; }

    /// <summary>
    /// Business rule manager
    /// </summary>
    public IConstraintManager ConstraintManager { get; set; }

    /// <summary>
    /// Creates the query based on the parameters
    /// </summary>
    public Expression<Func<Product, bool>> SatisfiedBy()
    {
        Specification<Product> spec;
        spec = new TrueSpecification<Product>();
        // The product type filter always applies, whichever intention branch below is taken.
        spec &= new DirectSpecification<Product>(pv => pv.ProductType.ID.Equals(ProductTypeID));

        #region Check for ConstraintManager
            if (null != ConstraintManager)
            {
                // Only manufacturers in AllowedCompanyList for this product type pass. When no
                // ConstraintManager is set, every manufacturer is allowed.
                var constraintItem = ConstraintManager.GetItem(ProductTypeID);
                spec &= new DirectSpecification<Product>(pv => constraintItem.AllowedCompanyList.Exists(id => id.Equals(pv.Company.ID)));
            }
        #endregion

        #region Check intentions 
        // The intention branches are exclusive and checked in this order: favourites,
        // user-defined, then SearchID. The first one that applies returns, so any later flags are
        // ignored.
        if (Favorites != null && OnlyFavorites)
        {
            List<Guid> productIds = Favorites.GetAllProductsFromCompany(CompGuid);
            spec &= new DirectSpecification<Product>(pv => productIds.Contains(pv.ID));
            return spec.SatisfiedBy();
        }
        if (OnlyUserdefined)
        {
            // Only rows whose IsUserDefined is true pass this filter.
            spec &= new DirectSpecification<Product>(pv => pv.IsUserDefined.Value);
            return spec.SatisfiedBy();
        }
        // Guid.Empty means no single product is being searched for.
        if (!SearchID.Equals(Guid.Empty))
        {
            spec &= new DirectSpecification<Product>(pv => pv.ID.Equals(SearchID));
            return spec.SatisfiedBy();
        }
        if (!OnlyUserdefined)
        {
            // ANDing true leaves the filter unchanged, so only the type and manufacturer filters
            // remain.
            spec &= new DirectSpecification<Product>(pv => true);
            return spec.SatisfiedBy();
        }
        #endregion

        return spec.SatisfiedBy();
    }
}
}
