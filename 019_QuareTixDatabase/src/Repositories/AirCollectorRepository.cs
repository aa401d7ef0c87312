/*
 * Extends the generic product repository for Luftkollektor with a lookup of a Luftkollektorart by
 * exact name through an NHibernate criteria query.
 */
namespace QuareTix.Database.Repositories
{
	using NHibernate.Criterion;
	using Model.AirCollector;
	using Interfaces;

	public class AirCollectorRepository : ProductRepository<Luftkollektor>, IAirCollectorRepository
	{
		public virtual Luftkollektorart GetAircollectorType(string aircollectorTypeName)
		{
			using (var session = SessionFactory.OpenSession())
			{
				var criteria = session.CreateCriteria(typeof(Luftkollektorart))
					.Add(Restrictions.Eq("Name", aircollectorTypeName));

				// UniqueResult returns null when no name matches and throws when more than one row
				// matches.
				var aircollectorType = criteria.UniqueResult<Luftkollektorart>();

				return aircollectorType;
			}
		}
	}
}
