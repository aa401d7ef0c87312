namespace QuareTix.Database.Repositories {
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Linq;
	using System.Reflection;
	using NHibernate;
	using NHibernate.Criterion;
	using NHibernate.Transform;
	using Model.Common;
	using Interfaces;

	/// <summary>
	/// Repository for <see cref="Product"/> objects.
	/// </summary>
	public class ProductRepository<T> : BaseRepository<T>, IProductRepository
		where T : Product, new()
	{
		/// <summary>
		/// Gets the class of type T aka the assigned subclass of <see cref="Product" />.
		/// </summary>
		/// <value>The class.</value>
		public virtual Type AssignedProductClass
		{
			// Fixed by the generic argument, so subclasses override this only to report a narrower
			// type than the one the criteria queries use.
			get { return typeof (T); }
		}

		/// <summary>
		/// Gets the subclasses of T <see cref="Product" />.
		/// </summary>
		public virtual ArrayList GetSubclasses()
		{
			var subclasses = new ArrayList();
			// Only types in this assembly are scanned; subclasses of T defined in other assemblies
			// are never returned. Strict subclasses only, so T itself is not in the list.
			Type[] assemblyTypes = Assembly.GetExecutingAssembly().GetTypes();

			foreach (Type type in assemblyTypes) {
				if (type.IsSubclassOf(typeof (T))) {
					subclasses.Add(type);
				}
			}

			return subclasses;
		}

		/// <summary>
		/// Gets all T objects.
		/// </summary>
		/// <returns>Returns all registered products of type T.</returns> 
		public virtual IList<Product> GetProducts()
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria = AddFilter(criteria);
				criteria = criteria.AddOrder(Order.Asc("Name"));
				criteria = AddAvailabilityFilter(criteria);
				// Joined or eagerly fetched collections yield one row per child, so the same root
				// entity can appear several times; this collapses them in memory after the query
				// runs.
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets all T objects with a preloaded ProductGroupings property.
		/// </summary>
		/// <returns>Returns all registered products of type T.</returns> 
		public virtual IList<Product> GetProductsWithGroupingsAndAvailabilities()
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				// Collections are loaded while the session is open because the session is disposed
				// before the caller touches the objects; lazy access afterwards would fail.
				criteria.SetFetchMode("ProductGroupings", FetchMode.Eager);
				criteria.SetFetchMode("ExclusiveAvailability", FetchMode.Eager);
				criteria.SetFetchMode("NonAvailability", FetchMode.Eager);
				criteria = AddFilter(criteria);
				criteria = criteria.AddOrder(Order.Asc("Name"));
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets all T objects with a preloaded ProductGroupings property.
		/// </summary>
		/// <returns>Returns all registered products of type T.</returns> 
		public virtual IList<Product> GetUserdefinedProductsWithGroupingsAndAvailabilities()
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>()
					.Add(Restrictions.Eq("Userdefined", true));
				criteria.SetFetchMode("ProductGroupings", FetchMode.Eager);
				criteria.SetFetchMode("ExclusiveAvailability", FetchMode.Eager);
				criteria.SetFetchMode("NonAvailability", FetchMode.Eager);
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets the first T object found with the specified <see cref="Product.ID">ProductId</see>.
		/// </summary>
		/// <param name="productID">The product ID.</param> 
		/// <returns>Returns the first found product of type T that matches the given <see cref="Product.ID"/>.</returns> 
		public virtual Product GetProductByID(Guid productID)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.SetFetchMode("ProductGroupings", FetchMode.Eager);
				criteria.SetFetchMode("ExclusiveAvailability", FetchMode.Eager);
				criteria.SetFetchMode("NonAvailability", FetchMode.Eager);
				// No AddFilter here, so a product hidden by the general filter can still be found
				// by its ID, subject only to the availability filter.
				criteria.Add(Restrictions.Eq("ID", productID));
				criteria = AddAvailabilityFilter(criteria);

				// UniqueResult throws if the query returns more than one row. With eager
				// collection fetches and no distinct transformer, a product with several groupings
				// can produce several rows.
				return criteria.UniqueResult<T>();
			}
		}

		/// <summary>
		/// Gets the <see cref="Productgroup">productgroups</see> for a given <see cref="Product">product ID</see>.
		/// </summary>
		/// <param name="productID">The product ID.</param> 
		/// <returns>Returns the desired productgrups.</returns>
		public virtual IList<Productgroup> GetProductgroupsForProductID(Guid productID)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<Productgroup>();
				// The alias is not referenced later; the nested criteria joins group to grouping
				// to product and restricts by product ID.
				criteria.CreateCriteria("ProductGroupings", "ProductGrouping")
						.CreateCriteria("Product")
						.Add(Restrictions.Eq("ID", productID));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Productgroup>();
			}
		}

		/// <summary>
		/// Gets all T objects that are in a given Productgroup.
		/// </summary>
		/// <param name="groupName">The productgroup name.</param> 
		/// <returns>Returns the products that are within the desired productgroup.</returns>
		public virtual IList<Product> GetProductsInProductGroup(string groupName)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				// No filter, availability restriction or ordering is applied here, unlike
				// GetProducts.
				criteria.CreateCriteria("ProductGroupings")
						.CreateCriteria("Productgroup")
						.Add(Restrictions.Eq("Name", groupName));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets all userdefined products from the products repository.
		/// </summary>
		public virtual IList<Product> GetUserdefinedProducts()
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>()
					.Add(Restrictions.Eq("Userdefined", true));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets the products by company ID from the products repository.
		/// </summary>
		/// <param name="companyID">The ID of the desired company.</param>
		public virtual IList<Product> GetProductsByCompanyID(Guid companyID)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				// An empty company ID means no company restriction, so every filtered product of
				// type T is returned.
				if (!Guid.Empty.Equals(companyID)) {
					criteria.CreateCriteria("Company")
							.Add(Restrictions.Eq("ID", companyID));
				}
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets a <see cref="Product"/> when the product name and company specified in the justification match.
		/// </summary>
		/// <param name="productName">The desired products name.</param>
		/// <param name="companyID">The companies ID.</param>
		public virtual Product GetProductByNameAndCompanyID(string productName, Guid companyID)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.Add(Restrictions.Eq("Name", productName));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("ID", companyID));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				// Throws if more than one product with this name belongs to the company; returns
				// null if none does.
				return criteria.UniqueResult<T>();
			}
		}

		/// <summary>
		/// Gets a <see cref="Product"/> when the product name and company specified in the justification match.
		/// </summary>
		/// <param name="productName">The products name.</param>
		/// <param name="companyName">Name of the company.</param>
		public virtual Product GetProductByNameAndCompanyName(string productName, string companyName)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.Add(Restrictions.Eq("Name", productName));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("Name", companyName));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				// Company names are not keys, so two companies with the same name and product name
				// make this throw; GetFirstProductByNameAndCompanyName avoids that.
				return criteria.UniqueResult<T>();
			}
		}

		/// <summary>
		/// Gets the first found <see cref="Product"/> when the product name and company specified in the justification match.
		/// </summary>
		/// <param name="productName">The products name.</param> 
		/// <param name="companyName">Name of the company.</param>
		public Product GetFirstProductByNameAndCompanyName(string productName, string companyName)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.Add(Restrictions.Eq("Name", productName));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("Name", companyName));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());

				IList<T> products = criteria.List<T>();

				// Without an ordering the choice among several matches is not deterministic.
				return products.FirstOrDefault();
			}
		}

		/// <summary>
		/// Checks if a product combination company name/product name is unique in the database
		/// </summary>
		/// <param name="productName">The name of the product.</param>
		/// <param name="companyName">The company name.</param>
		/// <returns></returns>
		public bool IsProductUniqueByNameAndCompanyName(string productName, string companyName)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.Add(Restrictions.Eq("Name", productName));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("Name", companyName));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());

				IList<T> products = criteria.List<T>();
				// Returns false both for zero matches and for duplicates, so "not unique" does not
				// imply the combination exists.
				return products.Count == 1;
			}
		}

		/// <summary>
		/// Gets the first <see cref="Product"/> when the given product name matches.
		/// </summary>
		/// <param name="name">The product name.</param> 
		/// <returns>Returns the first found product of type T that matches the given product name.</returns> 
		public virtual Product GetFirstProductByName(string name)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.Add(Restrictions.Eq("Name", name));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());

				IList<T> products = criteria.List<T>();

				return products.FirstOrDefault();
			}
		}

		/// <summary>
		/// Gets the persistent instances of all objects with the specified <see cref="Product.ID">ProductIDs</see> using one query.
		/// </summary>
		/// <param name="productIDs">Some productIDs.</param> 
		/// <returns>Returns the product objects of all the desired IDS.</returns> 
		public virtual IList<Product> GetProductsByIDs(ArrayList productIDs)
		{
			// A null list gives an empty result; an empty but non-null list still reaches the IN
			// restriction.
			if (productIDs == null) {
				return new List<Product>();
			}

			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.SetFetchMode("ProductGroupings", FetchMode.Eager);
				criteria.SetFetchMode("ExclusiveAvailability", FetchMode.Eager);
				criteria.SetFetchMode("NonAvailability", FetchMode.Eager);
				criteria = criteria.Add(Restrictions.In("ID", productIDs));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());

				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Gets the persistent instances of all objects with the specified <see cref="Company.Name">CompanyNames</see> using one query.
		/// </summary>
		/// <param name="companyNames">Some companyNames.</param> 
		/// <returns>Returns the product objects of all the desired companies.</returns> 
		public virtual IList<Product> GetProductsByCompanyNames(ArrayList companyNames)
		{
			// Null or empty means no company restriction, falling back to the full ordered list.
			if (companyNames == null || companyNames.Count == 0) {
				return GetProducts();
			}

			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.In("Name", companyNames));

				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());

				return criteria.List<Product>();
			}
		}

		/// <summary>
		/// Saves or Updates a Product
		/// </summary>
		/// <param name="product">Specified Product</param>
		public virtual void SaveOrUpdateProduct(Product product)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				session.SaveOrUpdate(product);
				// Each call uses its own session with no explicit transaction, so the write is
				// committed by the flush alone and an exception leaves earlier flushed changes in
				// place.
				session.Flush();
			}
		}

		/// <summary>
		/// Updates a Product
		/// </summary>
		/// <param name="product">Specified Product</param>
		public virtual void UpdateProduct(Product product)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				// Update throws if the session already holds another instance with the same ID;
				// with a fresh session that only occurs if the object graph contains duplicates.
				session.Update(product);
				session.Flush();
			}
		}

		/// <summary>
		/// Saves or Updates a Company
		/// </summary>
		/// <param name="company">Specified Company</param>
		public virtual void SaveOrUpdateCompany(Company company)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				session.SaveOrUpdate(company);
				session.Flush();
			}
		}

		/// <summary>
		/// Updates a Company
		/// </summary>
		/// <param name="company">Specified Company</param>
		public virtual void UpdateCompany(Company company)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				session.Update(company);
				session.Flush();
			}
		}

		/// <summary>
		/// Deletes a Product.
		/// </summary>
		/// <param name="product">Specified Product</param>
		public virtual void DeleteProduct(Product product)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				session.Delete(product);
				session.Flush();
			}
		}

		/// <summary>
		/// Deletes a Company.
		/// </summary>
		/// <param name="company">Specified Company</param>
		public virtual void DeleteCompany(Company company)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				session.Delete(company);
				session.Flush();
			}
		}

		/// <summary>
		/// Deletes an userdefined product.
		/// </summary>
		/// <param name="productID">The ProductID.</param>
		public virtual void DeleteUserdefinedProductByID(Guid productID)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<T>();
				criteria.Add(Restrictions.Eq("ID", productID));
				// The Userdefined restriction means a built-in product with this ID is silently
				// left untouched.
				criteria.Add(Restrictions.Eq("Userdefined", true));

				Product product = criteria.UniqueResult<Product>();

				if (product != null) {
					session.Delete(product);
					session.Flush();
				}
			}
		}

		/// <summary>
		/// Deletes an userdefined company.
		/// </summary>
		/// <param name="companyID">The CompanyID.</param>
		public virtual void DeleteUserdefinedCompanyByID(Guid companyID)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				ICriteria criteria = session.CreateCriteria<Company>();
				criteria.Add(Restrictions.Eq("ID", companyID));
				criteria.Add(Restrictions.Eq("Userdefined", true));

				Company company = criteria.UniqueResult<Company>();

				if (company != null) {
					// A missing or non-userdefined company is a silent no-op rather than an error.
					session.Delete(company);
					session.Flush();
				}
			}
		}

		/// <summary>
		/// Initializes the collections of a product.
		/// </summary>
		/// <param name="product">The given product.</param>
		public virtual void InitializeCollectionsOf(Product product)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				// Reattaches the detached product so its lazy collections can load; this also
				// schedules it for update, though no flush follows.
				session.Update(product);

				// The product must be used only after this returns; the session closes with the
				// using block, so any collection left uninitialized cannot load later.
				if (!NHibernateUtil.IsInitialized(product.ExclusiveAvailability))
					NHibernateUtil.Initialize(product.ExclusiveAvailability);
				if (!NHibernateUtil.IsInitialized(product.NonAvailability))
					NHibernateUtil.Initialize(product.NonAvailability);
				if (!NHibernateUtil.IsInitialized(product.ProductGroupings))
					NHibernateUtil.Initialize(product.ProductGroupings);
			}
		}

		/// <summary>
		/// Gets all IDs of products of a certain company.
		/// </summary>
		/// <param name="companyID">The ID of the desired company.</param>
		public virtual IList<Guid> GetProductIDsByCompanyID(Guid companyID)
		{
			return GetIDsByCompanyID(companyID);
		}

		/// <summary>
		/// Checks if the specified company is already in the company database.
		/// </summary>
		/// <param name="company">The desired company.</param>
		public virtual bool IsCompanyInRepository(Company company)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				// Only the ID is checked; a company with the same name but a different ID reports
				// false.
				return session.Get<Company>(company.ID) != null;
			}
		}

		/// <summary>
		/// Inserts the specified company in the product repository, but only if it 
		/// does not yet exist in the database (i.e. if its ID is unique).
		/// </summary>
		/// <param name="company">The desired company.</param>
		/// <returns>Returns the newly inserted or the existing company object.</returns>
		public virtual Company InsertCompany(Company company)
		{
			Company result;
			using (ISession session = SessionFactory.OpenSession()) {
				result = session.Get<Company>(company.ID);
				if (result == null) {
					// Merge with a stale version would be treated as an update of an existing row.
					// Resetting first makes it an insert. The merged copy is returned, not the
					// argument.
					company.ResetVersion();
					result = session.Merge(company);
				}
				session.Flush();
			}
			return result;
		}

		/// <summary>
		/// Checks if the specified product is already in the product database.
		/// </summary>
		/// <param name="product">The desired product.</param>
		public virtual bool IsProductInRepository(Product product)
		{
			using (ISession session = SessionFactory.OpenSession()) {
				return session.Get<Product>(product.ID) != null;
			}
		}

		/// <summary>
		/// Inserts the specified product in the product repository, but only if it 
		/// does not yet exist in the database (i.e. if its ID is unique).
		/// </summary>
		/// <param name="product">The desired product.</param>
		/// <returns>Returns the newly inserted or the updated product object.</returns>
		/// <remarks>If the product's company exists neither by name nor by ID, it is inserted as well.</remarks>
		public virtual Product InsertProduct(Product product)
		{
			var productID = product.ID;
			// The company is inserted only if it matches neither by name nor by ID. If a name
			// match exists under a different ID, product.Company keeps its own ID and is not
			// replaced by the stored one.
			if (!CompanyExists(product.Company.Name)) {
				if (GetCompanyByID(product.Company.ID) == null) {
					product.Company = InsertCompany(product.Company);
				}
			}
			using (ISession session = SessionFactory.OpenSession()) {
				// An existing product is left unchanged, despite the doc comment's mention of an
				// update.
				if (session.Get<Product>(productID) == null) {
					product.ResetVersion();
					session.Merge(product);
				}
				session.Flush();
			}
			// Re-read with eager collections in a new session so the caller gets an initialized
			// copy. This can be null if the availability filter excludes it.
			return GetProductByID(productID);
		}
	}
}
