using System;
using System.Collections;
using System.Collections.Generic;
using QuareTix.Database.Helper;
using QuareTix.Database.Model.Common;
using NHibernate;
using NHibernate.Criterion;
using NHibernate.Transform;
using QuareTix.Database.Model.Heatpump;

namespace QuareTix.Database.Repositories
{
    /// <summary>
    /// Base repo class.  Contains basic repository methods.  The base class is responsible for managing the NHibernateSessionFactory.
    /// </summary>
    public class BaseRepository<T>
    {
        private NHibernateSessionFactory _sessionFactory;
        /// <summary>
        /// Empty list means no country filter. While it holds IDs, the company queries and
        /// AddAvailabilityFilter return only products with an exclusive availability in one of
        /// those countries.
        /// </summary>
        private ArrayList _filterCountryIDs = new ArrayList();

        public NHibernateSessionFactory SessionFactory
        {
            get { return _sessionFactory; }
            set { _sessionFactory = value; }
        }

        #region: CommonCompany

        /// <summary>
        /// Default implementation creates a new userdefined company with a randomized ID
        /// </summary>
        /// <returns></returns>
        public virtual Company CreateUserdefinedCompany()
        {
            return new Company {ID = Guid.NewGuid(), Userdefined = true, UpdatedAt = System.DateTime.Now};
        }

        /// <summary>
        /// Will add/create filters which are set by the programmer.
		/// Default implementation does not filter at all
        /// </summary>
        /// <param name="criteria">criteria on which the filtering (criterias) will be added </param>
        /// <returns>the enhanced criteria</returns>
        public virtual ICriteria AddFilter(ICriteria criteria)
        {
            return criteria;
        }

        /// <summary>
        /// Get a list of all companies. Use with caution : very big query!
        /// </summary>
        /// <remarks>
        /// A better method for general requirements might be: @see{GetCompanies(string typeName)}
        /// </remarks>
        /// <returns></returns>
        public virtual IList<Company> GetCompanies()
        {
            // Uses the bare class name of T as the HQL entity name; a name that is mapped more
            // than once may need the qualified form, as in the typeName overload.
            return GetCompanies(typeof(T).Name);
        }

        /// <summary>
        /// Get a list of all companies which have products
        /// </summary>
        /// <param name="typeName">give the needed type e.g. "Heatpump.Waermepumpe"</param>
        /// <returns></returns>
        public virtual IList<Company> GetCompanies(string typeName)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                string query;
                // The filtered query uses an inner join on ExclusiveAvailability, so products with
                // no availability rows drop out as soon as any country filter is set.
                if (_filterCountryIDs != null && _filterCountryIDs.Count > 0 )
                    query = BuildQueryWithAvailabilityFilter(typeName, "p.Company");
                else
                    query = BuildQueryWithOutAvailabilityFilter(typeName, "p.Company");
                
                var queryObject = session.CreateQuery(query);
                return queryObject.List<Company>();
            }
        }

        /// <summary>
        /// Get a list of company which are userdefined and have no products
        /// </summary>
        /// <returns></returns>
        public virtual IList<Company> GetCompaniesUserdefinedWithoutProducts()
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                return session.CreateQuery("from Company as c where c.Userdefined = True and not exists (select p.Company from Product as p where p.Company = c)").
                    List<Company>();
            }
        }

        /// <summary>
        /// Gets the company head properties only.
        /// you get a "summary" object with head properties only
        /// </summary>
        /// <returns></returns>
        public virtual IList<Company> GetCompaniesUserdefinedWithoutProductsWithHeadPropertiesOnly()
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                // The transformer fills only Name, ID and Userdefined; every other Company member
                // keeps its default, so these objects are not full entities.
                IQuery queryObject = session.CreateQuery("select c.Name as Name, c.ID as ID, c.Userdefined as Userdefined from Company as c where c.Userdefined = True and not exists (from Product as p where p.Company = c)");
                queryObject.SetResultTransformer(new AliasToBeanResultTransformer(typeof (Company)));
                return queryObject.List<Company>();
            }
        }

        /// <summary>
        /// Gets the head properties only.
        /// you get a "summary" object with head properties only
        /// </summary>
        /// <returns></returns>
        public virtual IList<Company> GetCompaniesWithHeadPropertiesOnly()
        {
            return GetCompaniesWithHeadPropertiesOnly(typeof(T).Name);
        }

        /// <summary>
        /// Gets the company head properties only.
        /// you get a "summary" object with head properties only
        /// </summary>
        /// <param name="typeName">give the needed type e.g. "Heatpump.Waermepumpe"</param>
        /// <returns></returns>
        public virtual IList<Company> GetCompaniesWithHeadPropertiesOnly(string typeName)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                string query;
                if (_filterCountryIDs != null && _filterCountryIDs.Count > 0 )
                    query = BuildQueryWithAvailabilityFilter(typeName, "p.Company.Name as Name, p.Company.ID as ID, p.Company.Userdefined as Userdefined");
                else
                    query = BuildQueryWithOutAvailabilityFilter(typeName, "p.Company.Name as Name, p.Company.ID as ID, p.Company.Userdefined as Userdefined");

                var queryObject = session.CreateQuery(query);
                queryObject.SetResultTransformer(new AliasToBeanResultTransformer(typeof (Company)));
                return queryObject.List<Company>();
            }
        }

        /// <summary>
        /// Build query string for methods without availability filter
        /// </summary>
        /// <param name="typeName"></param>
        /// <param name="select"></param>
        /// <returns></returns>
        private static string BuildQueryWithOutAvailabilityFilter(string typeName, string select)
        {
            return String.Format("select distinct {0} from {1} as p", select, typeName);
        }

        /// <summary>
        /// Build query string for methods with availability filter
        /// </summary>
        /// <param name="typeName"></param>
        /// <param name="select"></param>
        /// <returns></returns>
        private string BuildQueryWithAvailabilityFilter(string typeName, string select)
        {
            // The IDs are placed into the HQL text directly as their ToString form, not as
            // parameters. Each element's string must therefore be valid inside the in (...) list.
            var countryIDs = String.Join(",", Array.ConvertAll(_filterCountryIDs.ToArray(), 
                arrayItem => arrayItem.ToString()));
            return String.Format("select distinct {0} from {1} as p join p.ExclusiveAvailability as a join a.Country as c with c.ID in ({2})", select, typeName, countryIDs);
        }

        /// <summary>
        /// Get list of companies with name containing filter.
        ///</summary>
        /// <param name="filter"></param>
        /// <returns>List of companies with that name</returns>
        public virtual IList<Company> GetCompaniesWithNameLike(string filter)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                return 
                    session.CreateCriteria<Company>()
                    .Add(Restrictions.InsensitiveLike("Name", filter, MatchMode.Anywhere))
                    .SetResultTransformer(new DistinctRootEntityResultTransformer())
                    .List<Company>();
            }
        }

        /// <summary>
        /// Get list of companies which name starts with filter string
        ///</summary>
        /// <param name="filter"></param>
        /// <returns>List of companies with that name</returns>
        public virtual IList<Company> GetCompaniesStartsWithName(string filter)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                return
                    session.CreateCriteria<Company>()
                    .Add(Restrictions.InsensitiveLike("Name", filter, MatchMode.Start))
                    .SetResultTransformer(new DistinctRootEntityResultTransformer())
                    .List<Company>();
            }
        }

        /// <summary>
        /// Get company with ID == companyID irrespective off availability
        ///
        /// needed by specifc type affine management classes to link up new products (not part of IManagement !)
        ///</summary>
        /// <param name="companyID"></param>
        /// <returns>null if not found</returns>
        public virtual Company GetCompanyByID(Guid companyID)
        {
            using (var session = SessionFactory.OpenSession())
            {
                return session.CreateCriteria<Company>()
                    .Add(Restrictions.Eq("ID", companyID))
                    .UniqueResult<Company>();
            }
        }

        /// <summary>
        /// Get company name with ID == companyID irrespective off availability.
        /// 
        /// needed by specific type affine management classes to link up new products (not part of IManagement !)
        /// </summary>
        /// <param name="companyID">To check id</param>
        /// <returns>String representing the company name</returns>
        public virtual string GetCompanyNameByID(Guid companyID)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                return session.CreateCriteria<Company>()
                    .Add(Restrictions.Eq("ID", companyID))
                    .SetProjection(Projections.Property("Name"))
                    .UniqueResult<string>();
            }
        }

        /// <summary>
        /// Get company with name == companyName irrespective off availability
        /// </summary>
        /// <param name="companyName"></param>
        /// <returns>null if not found</returns>
        public virtual Company GetCompanyByName(string companyName)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                // UniqueResult throws if two companies share the name; the distinct transformer
                // does not merge separate rows.
                return session.CreateCriteria<Company>()
                                .Add(Restrictions.Eq("Name", companyName))
                    .SetResultTransformer(new DistinctRootEntityResultTransformer())
                    .UniqueResult<Company>();
            }
        }


        /// <summary>
        /// Checks the existence of a specific company name
        /// </summary>
        /// <param name="companyName">Name of the company.</param>
        /// <returns></returns>
        public virtual bool CompanyExists(string companyName)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                return (session.CreateCriteria<Company>().Add(Restrictions.Eq("Name", companyName)).
                    SetResultTransformer(new DistinctRootEntityResultTransformer()).
                    SetMaxResults(1).UniqueResult<Company>()) != null;


            }
        }

        /// <summary>
        /// Gets the standard company.
        /// </summary>
        /// <returns></returns>
        public virtual Company GetStandardCompany()
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                // Looks up the company by the fixed name "Standard"; returns null when none
                // exists.
                return session.CreateCriteria<Company>().Add(Restrictions.Eq("Name", "Standard")).
                    UniqueResult<Company>();
            }
        }

        #endregion

        #region: Helper functions

        /// <summary>
        /// Gets the IDs of the products of a company. Used by the link class to get the right ID for e.g. a speicher.
        /// </summary>
        /// <param name="companyID">companyID to be tested.</param>
        ///<returns>List of product IDs of that company</returns>
        public virtual IList<Guid> GetIDsByCompanyID(Guid companyID)
        {
            using (ISession session = SessionFactory.OpenSession())
            {
                var criteria = session.CreateCriteria(typeof(T));
                criteria.CreateCriteria("Company")
                    .Add(Restrictions.Eq("ID", companyID));
                return criteria.SetProjection(Projections.Property("ID")).List<Guid>();
            }

        }
        #endregion

        #region: Exclusive Availability Filter

        /// <summary>
        /// Will add/create filters which are set by the programmer.
        /// Default action: no filtering at all.
        /// </summary>
        /// <param name="criteria">criteria on which the filtering (criterias) will be added </param>
        /// <returns>the enhanced criteria</returns>
        public virtual ICriteria AddAvailabilityFilter(ICriteria criteria)
        {
            if (_filterCountryIDs != null && _filterCountryIDs.Count != 0)
            {
                ICriteria availabilityCriteria = criteria.CreateCriteria("ExclusiveAvailability", "Availability");
                ICriteria countryCriteria = availabilityCriteria.CreateCriteria("Country");
                // The distinct root transformer removes the repeated root rows produced when one
                // product is available in several of the filtered countries.
                countryCriteria.Add(Restrictions.In("ID", _filterCountryIDs)).
                    SetResultTransformer(new DistinctRootEntityResultTransformer());

            }
            return criteria;
        }

        /// <summary>
        /// Clears the exclusive availability filter.
        /// </summary>
        public virtual void ClearExclusiveAvailabilityFilter()
        {
            _filterCountryIDs = new ArrayList();
        }

        /// <summary>
        /// Sets exclusive availability filter by country id
        /// </summary>
        /// <param name="countryIDs">Array with the country ids</param>
        public virtual void SetExclusiveAvailabilityFilterByCountryIDs(ArrayList countryIDs )
        {
            // Keeps the caller's list itself, not a copy, so later changes the caller makes to
            // that list change the filter. Passing null turns the filter off, but the Add...
            // methods would then throw.
            _filterCountryIDs = countryIDs;
        }

        /// <summary>
        /// Sets the exclusive availability filter by country isocode.
        /// </summary>
        /// <param name="isocodes">isocodes of the countries</param>
        public virtual void SetExclusiveAvailabilityFilterByCountryIsocodes(ArrayList isocodes)
        {
            // Adds to the current filter and does not replace it; call
            // ClearExclusiveAvailabilityFilter first for a fresh set.
            foreach (string isocode in isocodes)
            {
                AddExclusiveAvailabilityFilterByCountryIsocode(isocode);
            }
        }

        /// <summary>
        /// Adds the exclusive availability filter by country isocode to the existing filter.
        /// </summary>
        /// <param name="isocode"></param>
        public virtual void AddExclusiveAvailabilityFilterByCountryIsocode(string isocode)
        {
            using (ISession session = SessionFactory.OpenSession())
            {

                // Unknown isocodes are ignored silently, and duplicates are skipped. If every code
                // is unknown, the filter stays empty and nothing is filtered.
                var country = session.CreateCriteria<Country>().Add(Restrictions.Eq("IsoCode", isocode)).UniqueResult<Country>();
                if (country != null) 
                    if (!_filterCountryIDs.Contains(country.ID))
                        _filterCountryIDs.Add(country.ID);
            }
        }

        #endregion
   }
}
