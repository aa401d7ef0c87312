using System;
using System.Collections;
using System.Linq;
using System.Runtime.InteropServices;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Boiler;
using QuareTix.Database.Model.Common;

namespace QuareTix.Database
{
    /// <summary>
    /// COM-visible facade over IProductRepository: it turns string IDs into Guids and copies every
    /// result sequence into an ArrayList, because COM clients cannot consume generic collections.
    /// </summary>
    [ComVisible(true)]
    public class ProductRepositoryCOM : IProductRepositoryCOM
    {
        /// <summary>
        /// All calls are delegated here; subclasses keep their own, more specific reference to the
        /// same instance.
        /// </summary>
        private readonly IProductRepository _repository;

        /// <summary>
        /// Constructor
        /// </summary>
        protected ProductRepositoryCOM(IProductRepository repository)
        {
            // The repository is stored without a null check, so a null argument only fails on the
            // first delegated call.
            _repository = repository;
        }

        /// <summary>
        /// Gets the repository.
        /// </summary>
        public virtual IProductRepository GetRepository()
        {
            return _repository;
        }

        #region Common functions

        /// <summary>
        /// Gibt alle Produkte zurück.
        /// </summary>
        public virtual ArrayList GetProducts()
        {
            // ToArray materialises the whole result before it is wrapped, so the ArrayList is a
            // snapshot and holds no open query.
            return new ArrayList(_repository.GetProducts().ToArray());
        }

        /// <summary>
        /// Gets all Products with their groupings and availabilities in one go.
        /// </summary>
        public virtual ArrayList GetProductsWithGroupingsAndAvailabilities()
        {
            return new ArrayList(_repository.GetProductsWithGroupingsAndAvailabilities().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste aller Produkte mit der angegebenen Firmen-ID zurück.
        /// </summary>
        public virtual ArrayList GetProductsByCompanyID(string companyID)
        {
            // new Guid throws FormatException for a malformed ID and ArgumentNullException for
            // null; neither is caught, so they reach the COM caller.
            return new ArrayList(_repository.GetProductsByCompanyID(new Guid(companyID)).ToArray());
        }

        /// <summary>
        /// Gibt eine Liste aller Produkt-IDs mit der angegebenen Firmen-ID zurück.
        /// </summary>
        public virtual ArrayList GetProductIDsByCompanyID(string companyID)
        {
            // This returns only IDs, not whole products, for the same company Guid conversion as
            // GetProductsByCompanyID.
            return new ArrayList(_repository.GetProductIDsByCompanyID(new Guid(companyID)).ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Produkte für die angegebenen IDs zurück
        /// </summary>
        public virtual ArrayList GetProductsByIDs(ArrayList productIDs)
        {
            // The ArrayList is passed through unchanged, so its element type is left to the
            // repository.
            return new ArrayList(_repository.GetProductsByIDs(productIDs).ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Produkte für die angegebenen Firmennamen zurück.
        /// </summary>
        public virtual ArrayList GetProductsByCompanyNames(ArrayList companyNames)
        {
            return new ArrayList(_repository.GetProductsByCompanyNames(companyNames).ToArray());
        }

        /// <summary>
        /// Gibt das Produkt mit der angegebenen ID zurück.
        /// </summary>
        public virtual Product GetProductByID(string productID)
        {
            // The string must parse as a Guid, for example "3f2504e0-4f89-11d3-9a0c-0305e82c3301";
            // any other text throws before the repository is reached.
            return _repository.GetProductByID(new Guid(productID));
        }

        /// <summary>
        /// Gibt das Produkt mit dem angegebenen Namen und der Firmen-ID zurück.
        /// </summary>
        public virtual Product GetProductByNameAndCompanyID(string productName, string companyID)
        {
            return _repository.GetProductByNameAndCompanyID(productName, new Guid(companyID));
        }

        /// <summary>
        /// Gibt das Produkt mit dem angegebenen Namen und dem Firmennamen zurück.
        /// </summary>
        public virtual Product GetProductByNameAndCompanyName(string productName, string companyName)
        {
            return _repository.GetProductByNameAndCompanyName(productName, companyName);
        }

        /// <summary>
        /// Holt das erste Product aus der Datenbank, das dem angegebenen Namen entspricht.
        /// </summary>
        /// <param name="productName">Name des Products</param>
        public virtual Product GetFirstProductByName(string productName)
        {
            return _repository.GetFirstProductByName(productName);
        }

        /// <summary>
        /// Returns the first product corresponding to the 
        /// specified name and company name.
        /// </summary>
        /// <param name="templateName">Name of the product</param>
        /// <param name="companyName">Name of the company</param>
        public Product GetFirstProductByNameAndCompanyName(string templateName, string companyName)
        {
            return _repository.GetFirstProductByNameAndCompanyName(templateName, companyName);
        }

        /// <summary>
        /// Checks for a single product with the current name and company name.
        /// If matching products is greater than one function return flase.
        /// </summary>
        /// <param name="templateName">Name of product</param>
        /// <param name="companyName">Name of Company</param>
        public bool IsProductUniqueByNameAndCompanyName(string templateName, string companyName)
        {
            // Unlike most members here, this method is not virtual, so subclasses cannot override
            // it.
            return _repository.IsProductUniqueByNameAndCompanyName(templateName, companyName);
        }

        #endregion

        #region Userdefined products/companies

        /// <summary>
        /// Gibt eine Liste der benutzerdefinierten Produkte zurück.
        /// </summary>
        public virtual ArrayList GetUserdefinedProducts()
        {
            return new ArrayList(_repository.GetUserdefinedProducts().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der benutzerdefinierten Produkte inklusive aller
        /// Groupings und Availabilities zurück.
        /// </summary>
        public virtual ArrayList GetUserdefinedProductsWithGroupingsAndAvailabilities()
        {
            return new ArrayList(_repository.GetUserdefinedProductsWithGroupingsAndAvailabilities().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Firmen zurück.
        /// </summary>
        public virtual ArrayList GetCompanies()
        {
            return new ArrayList(_repository.GetCompanies().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der Firmen zurück. Es werden nur Firmen zurückgegeben,
        /// für die eigene Namen, interne ID, Straße und Stadt gespeichert sind.
        /// </summary>
        public virtual ArrayList GetCompaniesWithHeadPropertiesOnly()
        {
            return new ArrayList(_repository.GetCompaniesWithHeadPropertiesOnly().ToArray());
        }
        

        /// <summary>
        /// Returns the list of companies which company name matches
        /// the given sql like filter condition.
        /// </summary>
        public virtual ArrayList GetCompaniesWithNameLike(string filter)
        {
            // The filter goes through as given; any wildcard characters must be supplied by the
            // caller.
            return new ArrayList(_repository.GetCompaniesWithNameLike(filter).ToArray());
        }
        /// <summary>
        /// gibt die Liste der Firmen mit den angegebenen Namen zurück
        /// </summary>
        public virtual ArrayList GetCompaniesStartsWithName(string filter)
        {
            return new ArrayList(_repository.GetCompaniesStartsWithName(filter).ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der benutzerdefinierten Firmen ohne Produkte zurück.
        /// </summary>
        public virtual ArrayList GetCompaniesUserdefinedWithoutProducts()
        {
            return new ArrayList(_repository.GetCompaniesUserdefinedWithoutProducts().ToArray());
        }

        /// <summary>
        /// Gibt eine Liste der benutzerdefinierten Firmen ohne Produkte zurück.
        /// Bei Firmen werden nur Namen, ID, Strasse und Stadt gespeichert.
        /// </summary>
        public virtual ArrayList GetCompaniesUserdefinedWithoutProductsWithHeadPropertiesOnly()
        {
            return new ArrayList(_repository.GetCompaniesUserdefinedWithoutProductsWithHeadPropertiesOnly().ToArray());
        }

        /// <summary>
        /// Gibt eine neu angelegte benutzerdefinierte Firma zurück.
        /// </summary>
        public virtual Company CreateUserdefinedCompany()
        {
            return _repository.CreateUserdefinedCompany();
        }
        #endregion

        #region Companies

        /// <summary>
        /// Gibt die Firma mit der angegenenen ID zurück.
        /// </summary>
        public virtual Company GetCompanyByID(string companyID)
        {
            return _repository.GetCompanyByID(new Guid(companyID));
        }

        /// <summary>
        /// Gibt die Firma mit dem angegebenen Namen zurück.
        /// </summary>
        public virtual Company GetCompanyByName(string companyName)
        {
            return _repository.GetCompanyByName(companyName);
        }

        /// <summary>
        /// Prüft, ob die angegebene Firma in der Datenbank vorhanden ist (anhand des Namens).
        /// </summary>
        public virtual bool CompanyExists(string companyName)
        {
            return _repository.CompanyExists(companyName);
        }
        
        /// <summary>
        /// Liefert die Firma "Standard" aus der Datenbank
        /// </summary>
        public virtual Company GetStandardCompany()
        {
            return _repository.GetStandardCompany();
        }

        /// <summary>
        /// Gibt den Firmennamen zurück, der mit der angegebenen FirmenId verknüpft ist,
        /// oder einen leeren String, falls die FirmenId nicht gültig ist oder es noch keine Zuordnung
        /// zwischen FirmenId und FirmenName gibt.
        /// </summary>
        public virtual string GetCompanyNameByID(string companyID)
        {
            // A malformed ID throws during Guid parsing and never reaches the repository's
            // empty-string fallback.
            return _repository.GetCompanyNameByID(new Guid(companyID));
        }

        #endregion

        #region Producttype

        /// <summary>
        /// Gibt eine Liste der Produktgruppen zurück, zu denen die angegebene
        /// ProductID gehört.
        /// </summary>
        public virtual ArrayList GetProductgroupsForProductID(string productID)
        {
            return new ArrayList(_repository.GetProductgroupsForProductID(new Guid(productID)).ToArray());
        }

        /// <summary>
        /// Gibt die Liste der Produkte zurück, die sich in einer bestimmten Produktgruppe
        /// befinden, erweitert um die Sekundär-Produktgruppen
        /// </summary>
        public virtual ArrayList GetProductsInProductGroup(string groupName)
        {
            return new ArrayList(_repository.GetProductsInProductGroup(groupName).ToArray());
        }
        #endregion

        #region Country availability

        /// <summary>
        /// Fügt g in den expliziten Ländervisibilitätsfilter das angegebene Land hinzu.
        /// Wird die Liste der zu filternden Länder mit Constraints angegeben, werden die Ländisocodes einfach
        /// zum Constraintsatz hinzugefügt.
        /// </summary>
        public virtual void AddExclusiveAvailabilityFilterByCountryIsocode(string isocode)
        {
            // This adds one country to the repository's filter state, which then applies to later
            // queries until it is cleared or replaced.
            _repository.AddExclusiveAvailabilityFilterByCountryIsocode(isocode);
        }

        /// <summary>
        /// Setzt die Länderliste für den Verfügbarkeitsschnitt.
        /// Wird die Liste der relevanten Länder bereits oder nur mit Constraints angegeben,
        /// wird wieder jedesmal die gesamte Liste neu erzeugt.
        /// </summary>
        public virtual void SetExclusiveAvailabilityFilterByCountryIDs(ArrayList countryIDs)
        {
            // This replaces the whole country list rather than adding to it.
            _repository.SetExclusiveAvailabilityFilterByCountryIDs(countryIDs);
        }

        /// <summary>
        /// Setzt die Länderliste für den Verfügbarkeitsschnitt.
        /// Wird die Liste der relevanten Länder bereits bzw. bisher nur mit Constraints angegeben,
        /// wird die gesammte Liste neu erzeugt.
        /// </summary>
        public virtual void SetExclusiveAvailabilityFilterByCountryIsocodes(ArrayList countryNames)
        {
            _repository.SetExclusiveAvailabilityFilterByCountryIsocodes(countryNames);
        }

        /// <summary>
        /// Die Länderliste wird gelöscht.
        /// </summary>
        public virtual void ClearExclusiveAvailabilityFilter()
        {
            // This resets the shared filter, so later queries are no longer limited by country.
            _repository.ClearExclusiveAvailabilityFilter();
        }

        #endregion

        #region Merging

        /// <summary>
        /// The parameter is typed object so COM clients can pass any variant; anything that is not
        /// a Product, including null, is ignored silently.
        /// </summary>
        public virtual void SaveOrUpdateProduct(object product)
        {
            if (!(product is Product))
                return;

            _repository.SaveOrUpdateProduct((Product)product);
        }

        /// <summary>
        /// Null and non-Company arguments return without saving or reporting anything.
        /// </summary>
        public virtual void SaveOrUpdateCompany(object company)
        {
            if (!(company is Company))
                return;

            _repository.SaveOrUpdateCompany((Company)company);
        }

        /// <summary>
        /// This cast is unchecked, so a non-Product argument throws InvalidCastException;
        /// HeatpumpRepositoryCOM overrides this method with a guarded version.
        /// </summary>
        public virtual void InitializeCollectionsOf(object product)
        {
            _repository.InitializeCollectionsOf((Product)product);
        }

        #endregion

        #region Delete Operations

        /// <summary>
        /// A wrong type or null is a silent no-op, so the caller cannot tell whether a delete took
        /// place.
        /// </summary>
        public virtual void DeleteProduct(object product)
        {
            if (!(product is Product))
                return;

            _repository.DeleteProduct((Product)product);
        }

        /// <summary>
        /// This follows the same type guard as DeleteProduct: only a Company reaches the
        /// repository.
        /// </summary>
        public virtual void DeleteCompany(object company)
        {
            if (!(company is Company))
                return;

            _repository.DeleteCompany((Company)company);
        }

        /// <summary>
        /// Only the ID is parsed here; the repository decides whether the product is user-defined.
        /// </summary>
        public virtual void DeleteUserdefinedProductByID(string productID)
        {
            _repository.DeleteUserdefinedProductByID(new Guid(productID));
        }

        public virtual void DeleteUserdefinedCompanyByID(string companyID)
        {
            _repository.DeleteUserdefinedCompanyByID(new Guid(companyID));
        }

        #endregion
    }
}
