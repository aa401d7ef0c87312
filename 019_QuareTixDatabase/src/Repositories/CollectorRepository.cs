/*
 * Reads collector reference-area types and adds a drainback restriction to collector criteria
 * while the Drainback flag is set on this repository instance.
 */
using System.Collections.Generic;
using QuareTix.Database.Helper;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Collector;
using NHibernate;
using NHibernate.Criterion;

namespace QuareTix.Database.Repositories
{
	public class CollectorRepository : ProductRepository<Kollektor>, ICollectorRepository
	{
		#region public attributes

		private bool hl;

		/// <summary>
		/// The value stays set across calls until changed, so every later AddFilter call on this
		/// instance follows it.
		/// </summary>
		public bool Drainback
		{
			set { hl = value; }
            get { return hl; }
		}
		#endregion

		#region Queries
		public virtual IList<Bezugsflaechenart> GetAllReferenceAreaElements()
		{
			using (var session = SessionFactory.OpenSession())
			{
				return session.CreateCriteria(typeof(Bezugsflaechenart))
							  .List<Bezugsflaechenart>();
			}
		}

		public virtual Bezugsflaechenart GetReferenceArea(string referenceAreaName)
		{
			using (var session = SessionFactory.OpenSession())
			{
				return session.CreateCriteria(typeof(Bezugsflaechenart))
							  .Add(Restrictions.Eq("Name", referenceAreaName))
							  .UniqueResult<Bezugsflaechenart>();
			}
		}
		#endregion

		public override ICriteria AddFilter(ICriteria criteria)
		{
			if (criteria == null)
				return null;

            // A false flag adds no condition at all; it does not restrict to non-drainback
            // collectors.
            if (Drainback)
				criteria.Add(Restrictions.Eq("Drainback", true));
			return criteria;
		}
	}
}
