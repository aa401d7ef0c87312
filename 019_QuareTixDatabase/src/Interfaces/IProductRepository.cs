/*
 * Declares the product and company operations that callers use without depending on the
 * implementing repository. These are lookups returning lists or single items by Guid, name text or
 * ArrayList; four methods that set, extend or clear an exclusive availability filter held by the
 * repository; and saves, inserts and deletions. Since callers see only these signatures, adding or
 * changing a member affects every implementation.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using QuareTix.Database.Model.Common;

namespace QuareTix.Database.Interfaces
{
    /// <summary>
    /// Product and company access that the COM facades and the import/export use; implemented by
    /// ProductRepository&lt;T&gt;.
    /// </summary>
    public interface IProductRepository
    {
        IList<Product> GetProducts();
        IList<Product> GetProductsWithGroupingsAndAvailabilities();
        IList<Product> GetUserdefinedProducts();
        IList<Product> GetUserdefinedProductsWithGroupingsAndAvailabilities();
        IList<Product> GetProductsByCompanyID(Guid companyID);
        IList<Guid> GetProductIDsByCompanyID(Guid companyID);
        /// <summary>
        /// ArrayList parameters carry no element type, so the compiler does not check what callers
        /// put in them; wrong element types surface only inside the implementation.
        /// </summary>
        IList<Product> GetProductsByIDs(ArrayList productIDs);
        IList<Product> GetProductsByCompanyNames(ArrayList companyNames);
        Product GetProductByID(Guid productID);
        Product GetProductByNameAndCompanyID(string productName, Guid companyID);
        Product GetProductByNameAndCompanyName(string productName, string companyName);
        Product GetFirstProductByName(string name);
        Product GetFirstProductByNameAndCompanyName(string productName, string companyName);
        bool IsProductUniqueByNameAndCompanyName(string productName, string companyName);
        IList<Company> GetCompanies();
        IList<Company> GetCompaniesWithHeadPropertiesOnly();
        IList<Company> GetCompaniesWithNameLike(string filter);
        IList<Company> GetCompaniesStartsWithName(string filter);
        IList<Company> GetCompaniesUserdefinedWithoutProducts();
        IList<Company> GetCompaniesUserdefinedWithoutProductsWithHeadPropertiesOnly();
        Company CreateUserdefinedCompany();
        Company GetCompanyByID(Guid companyID);
        Company GetCompanyByName(string companyName);
        bool CompanyExists(string companyName);
        Company GetStandardCompany();
        string GetCompanyNameByID(Guid companyID);
        IList<Productgroup> GetProductgroupsForProductID(Guid productID);
        IList<Product> GetProductsInProductGroup(string groupName);
        /// <summary>
        /// These four methods return nothing and change state held by the repository object, so
        /// their effect depends on the order of calls against the same instance.
        /// </summary>
        void AddExclusiveAvailabilityFilterByCountryIsocode(string isocode);
        void SetExclusiveAvailabilityFilterByCountryIDs(ArrayList countryIDs);
        void SetExclusiveAvailabilityFilterByCountryIsocodes(ArrayList isocodes);
        void ClearExclusiveAvailabilityFilter();
        void SaveOrUpdateProduct(Product product);
        void SaveOrUpdateCompany(Company company);
        void InitializeCollectionsOf(Product product);
        void DeleteProduct(Product product);
        void DeleteCompany(Company company);
        void DeleteUserdefinedProductByID(Guid productID);
        void DeleteUserdefinedCompanyByID(Guid companyID);
        /// <summary>
        /// Unlike SaveOrUpdateProduct, this returns a Product, which callers can use in place of
        /// the one they passed.
        /// </summary>
        Product InsertProduct(Product product);
    }
}
