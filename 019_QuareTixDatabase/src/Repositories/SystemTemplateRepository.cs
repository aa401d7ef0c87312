/*
 * Queries system templates through NHibernate criteria, narrowed by twelve tri-state feature flags
 * kept on the repository instance. The fluent SetFilter calls store flags, and
 * AddSystemTemplateFilter turns each set flag into an equality on its column. Most queries then
 * pass through the license-dependent step and the base class's availability filter. Flags persist
 * between queries until InitFilterFlags clears them, except that the hot water, space heating and
 * swimming pool queries reset them before and after use.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using QuareTix.Database.Helper;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model;
using QuareTix.Database.Model.Common;
using NHibernate;
using NHibernate.Criterion;
using NHibernate.Transform;

namespace QuareTix.Database.Repositories
{
	public class SystemTemplateRepository : ProductRepository<SystemTemplate>, ISystemTemplateRepository
	{
		#region Fields
		/// <summary>
		/// Each flag is tri-state: null leaves its column unrestricted, while true or false
		/// requires that exact value.
		/// </summary>
		private bool? _hasHotwater;
		private bool? _hasSpaceheating;
		private bool? _hasSwimmingpool;
		private bool? _hasProcessheating;
		private bool? _isDistrictheatingSytem;
		private bool? _hasBuffertank;
		private bool? _isSolarairSystem;
		private bool? _hasSolarcooling;
		private bool? _hasCombinationTank;
		private bool? _isLargeScaleSystem;
		private bool? _isHeatpumpSystem;
		private bool? _isBundle;
		#endregion

		/// <summary>
		/// Starts with every flag null, so at first no feature column is restricted.
		/// </summary>
		public SystemTemplateRepository()
		{
			InitFilterFlags();
		}

		/// <summary>
		/// Call this between unrelated queries; otherwise flags from earlier SetFilter calls keep
		/// applying.
		/// </summary>
		public void InitFilterFlags()
		{
			_hasHotwater = null;
			_hasSpaceheating = null;
			_hasSwimmingpool = null;
			_hasProcessheating = null;
			_isDistrictheatingSytem = null;
			_hasBuffertank = null;
			_isSolarairSystem = null;
			_hasSolarcooling = null;
			_hasCombinationTank = null;
			_isLargeScaleSystem = null;
			_isHeatpumpSystem = null;
			_isBundle = null;
		}

		#region Filtermethodes
		/// <summary>
		/// Each setter returns this so calls can chain. For example,
		/// SetFilterHasHotwater(true).SetFilterIsBundle(false) followed by GetSystemTemplates
		/// requires Trinkwarmwasser true and Paket false.
		/// </summary>
		public SystemTemplateRepository SetFilterIsBundle(bool value)
		{
			_isBundle = value;
			return this;
		}
		public SystemTemplateRepository SetFilterIsHeatpumpSystem(bool value)
		{
			_isHeatpumpSystem = value;
			return this;
		}
		public SystemTemplateRepository SetFilterIsLargeScaleSystem(bool value)
		{
			_isLargeScaleSystem = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasCombinationTank(bool value)
		{
			_hasCombinationTank = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasSolarcooling(bool value)
		{
			_hasSolarcooling = value;
			return this;
		}
		public SystemTemplateRepository SetFilterIsSolarairSystem(bool value)
		{
			_isSolarairSystem = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasBuffertank(bool value)
		{
			_hasBuffertank = value;
			return this;
		}
		public SystemTemplateRepository SetFilterIsDistrictheatingSytem(bool value)
		{
			_isDistrictheatingSytem = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasProcessheating(bool value)
		{
			_hasProcessheating = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasSwimmingpool(bool value)
		{
			_hasSwimmingpool = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasHotwater(bool value)
		{
			_hasHotwater = value;
			return this;
		}
		public SystemTemplateRepository SetFilterHasSpaceheating(bool value)
		{
			_hasSpaceheating = value;
			return this;
		}
		#endregion

		/// <summary>
		/// Uses whatever flags are currently set on this instance and sorts the results by Name.
		/// </summary>
		public virtual IList<SystemTemplate> GetSystemTemplates()
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria.AddOrder(Order.Asc("Name"));
				criteria = AddAvailabilityFilter(criteria);
				// Keeps one instance per template when joins added to the criteria repeat rows.
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		public virtual IList<SystemTemplate> GetSystemTemplatesForCompany(string companyName)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				// Adds a join to Company; the Name restriction passed here applies to the company
				// alias, while results are ordered by template name.
				criteria.AddOrder(Order.Asc("Name"));
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("Name", companyName));
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		public virtual IList<SystemTemplate> GetDomesticHotWaterTemplates()
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				// Clears all earlier flags so only the hot water restriction applies; the flag is
				// cleared again once the criteria hold it, so later queries do not inherit it.
				InitFilterFlags();
				_hasHotwater = true;

				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				InitFilterFlags();
				criteria = criteria.AddOrder(Order.Asc("Name"));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		public virtual IList<SystemTemplate> GetSpaceHeatingTemplates()
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				// Same reset as for hot water: the space heating flag applies to this query only.
				InitFilterFlags();
				_hasSpaceheating = true;

				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				InitFilterFlags();
				criteria = criteria.AddOrder(Order.Asc("Name"));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		public virtual IList<SystemTemplate> GetSwimmingPoolTemplates()
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				// Same reset as above: the swimming pool flag applies to this query only.
				InitFilterFlags();
				_hasSwimmingpool = true;

				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				InitFilterFlags();
				criteria = criteria.AddOrder(Order.Asc("Name"));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		/// <summary>
		/// Returns null when no template with this ID passes the stored flags and the availability
		/// filter. Because the feature flags still apply, stored flags can exclude an existing
		/// template.
		/// </summary>
		public virtual SystemTemplate GetSystemTemplateByID(Guid templateID)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				criteria.Add(Restrictions.Eq("ID", templateID));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				return criteria.UniqueResult<SystemTemplate>();
			}
		}

		/// <summary>
		/// A null list yields an empty list without opening a session. Otherwise the method returns
		/// the templates whose ID is in the list and that match the current flags.
		/// </summary>
		public virtual IList<SystemTemplate> GetSystemTemplatesByIDs(ArrayList templateIDs)
		{
			if (templateIDs == null)
				return new List<SystemTemplate>();

			using (ISession session = SessionFactory.OpenSession())
			{
				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				criteria = criteria.Add(Restrictions.In("ID", templateIDs));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		/// <summary>
		/// Delegates to the base lookup and casts the result; if the base returns null, the cast
		/// passes null through.
		/// </summary>
		public virtual SystemTemplate GetFirstSystemTemplateByName(string templateName)
		{
			return (SystemTemplate)GetFirstProductByName(templateName);
		}

		/// <summary>
		/// Filters the Company join by ID instead of by name; the feature flags and the
		/// availability filter still apply.
		/// </summary>
		public virtual IList<SystemTemplate> GetSystemTemplatesByCompanyID(Guid companyID)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				var criteria = AddSystemTemplateFilter(session.CreateCriteria(typeof(SystemTemplate)));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("ID", companyID));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				return criteria.List<SystemTemplate>();
			}
		}

		public virtual SystemTemplate GetSystemTemplateByNameAndCompanyID(string templateName, Guid companyID)
		{
			return (SystemTemplate)GetProductByNameAndCompanyID(templateName, companyID);
		}

		public virtual SystemTemplate GetSystemTemplateByNameAndCompanyName(string templateName, string companyName)
		{
			return (SystemTemplate)GetProductByNameAndCompanyName(templateName, companyName);
		}

		public virtual SystemTemplate GetFirstSystemTemplateByNameAndCompanyName(string templateName, string companyName)
		{
			return (SystemTemplate)GetFirstProductByNameAndCompanyName(templateName, companyName);
		}

		/// <summary>
		/// Looks up templates by the NameTSOL5_0 column and the company name and returns the first
		/// distinct match or null. It clears the stored feature flags as a side effect, and because
		/// AddSystemTemplateFilter is not called, no feature column is restricted here.
		/// </summary>
		public SystemTemplate GetFirstSystemTemplateByNameTSOL5_0AndCompanyName(string templateNameTSOL5_0, string companyName)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
                InitFilterFlags();
				var criteria = session.CreateCriteria<SystemTemplate>(); 
				criteria.Add(Restrictions.Eq("NameTSOL5_0", templateNameTSOL5_0));
				criteria = AddFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				criteria.CreateCriteria("Company")
						.Add(Restrictions.Eq("Name", companyName));
				criteria.SetResultTransformer(new DistinctRootEntityResultTransformer());
				// FirstOrDefault gives null when nothing matches instead of throwing the way
				// UniqueResult does on several matches.
				return criteria.List<SystemTemplate>().FirstOrDefault();
			}
		}

		public virtual bool IsSystemTemplateUniqueByNameAndCompanyName(string templateName, string companyName)
		{
			return IsProductUniqueByNameAndCompanyName(templateName, companyName);
		}

		/// <summary>
		/// Passes the criteria through unchanged apart from the null check; the template queries
		/// here route through it before the availability filter.
		/// </summary>
		private ICriteria AddLicenseDependentSystemTemplateFilter(ICriteria criteria)
		{
			if (criteria == null)
				return null;

			return criteria;
		}

		private ICriteria AddSystemTemplateFilter(ICriteria criteria)
		{
			if (criteria == null)
				return null;

			// Collects one equality per set flag, all joined with AND; when every flag is null,
			// the conjunction holds no restriction.
			Conjunction conj = Restrictions.Conjunction();

			// For example, _hasHotwater set to true adds Trinkwarmwasser = true, while a null flag
			// adds nothing.
			if (_hasHotwater.HasValue)
				conj.Add(Restrictions.Eq("Trinkwarmwasser", _hasHotwater.Value));
			if (_hasSpaceheating.HasValue)
				conj.Add(Restrictions.Eq("Heizung", _hasSpaceheating.Value));
			if (_hasSwimmingpool.HasValue)
				conj.Add(Restrictions.Eq("Schwimmbad", _hasSwimmingpool.Value));
			if (_hasProcessheating.HasValue)
				conj.Add(Restrictions.Eq("Prozesswaerme", _hasProcessheating.Value));
			if (_isDistrictheatingSytem.HasValue)
				conj.Add(Restrictions.Eq("Nahwaerme", _isDistrictheatingSytem.Value));
			if (_hasBuffertank.HasValue)
				conj.Add(Restrictions.Eq("Pufferspeicher", _hasBuffertank.Value));
			if (_isSolarairSystem.HasValue)
				conj.Add(Restrictions.Eq("Luftkollektor", _isSolarairSystem.Value));
			if (_hasSolarcooling.HasValue)
				conj.Add(Restrictions.Eq("Kuehlung", _hasSolarcooling.Value));
			if (_hasCombinationTank.HasValue)
				conj.Add(Restrictions.Eq("Kombispeicher", _hasCombinationTank.Value));
			if (_isLargeScaleSystem.HasValue)
				conj.Add(Restrictions.Eq("Grossanlage", _isLargeScaleSystem.Value));
			if (_isHeatpumpSystem.HasValue)
				conj.Add(Restrictions.Eq("Waermepumpenanlage", _isHeatpumpSystem.Value));
			if (_isBundle.HasValue)
				conj.Add(Restrictions.Eq("Paket", _isBundle.Value));

			criteria.Add(conj);
			return criteria;
		}


		/// <summary>
		/// Applies the license-dependent step and then the availability filter, without the feature
		/// flags; null criteria are passed on as null to the availability filter.
		/// </summary>
		public override ICriteria AddFilter(ICriteria criteria)
		{
			return AddAvailabilityFilter(AddLicenseDependentSystemTemplateFilter(criteria));
		}

		/// <summary>
		/// Delegates to the base lookup and casts each result; Cast throws if any item is not a
		/// SystemTemplate.
		/// </summary>
		public virtual IList<SystemTemplate> GetSystemTemplatesByCompanyNames(ArrayList companyNames)
		{
			return GetProductsByCompanyNames(companyNames).Cast<SystemTemplate>().ToList();
		}

		/// <summary>
		/// Each tag runs its own query in its own session. All stops at the first missing tag and
		/// returns true for an empty list, and a null list throws.
		/// </summary>
		public bool AllDataAllgClassnamesExist(List<string> templateTags)
		{
			return templateTags.All(DataAllgClassnameExists);
		}

		public virtual bool DataAllgClassnameExists(string templateTag)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				var criteria = session.CreateCriteria<SystemTemplate>();
				// The tag is used as the LIKE pattern with no wildcards added, so it matches the
				// whole value case-insensitively unless it contains % or _ itself.
				criteria.Add(Restrictions.InsensitiveLike("DataAllgClassname", templateTag));
				criteria = AddLicenseDependentSystemTemplateFilter(criteria);
				criteria = AddAvailabilityFilter(criteria);
				// Feature flags are not applied here, so this check ignores any stored SetFilter
				// values.
				return criteria.List().Count > 0;
			}
		}
	}
}
