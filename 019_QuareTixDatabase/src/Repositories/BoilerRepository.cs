/*
 * Reads boiler lookup types, each query in its own short-lived session whose results are detached
 * once the session is disposed.
 */
using System.Collections.Generic;
using QuareTix.Database.Helper;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Boiler;
using NHibernate.Criterion;

namespace QuareTix.Database.Repositories
{
	public class BoilerRepository : ProductRepository<Kessel>, IBoilerRepository
	{
		#region Queries

		public virtual IList<Nachheizungstyp> GetAllBackupHeatElements()
		{
			using (var session = SessionFactory.OpenSession())
			{
				return session.CreateCriteria(typeof(Nachheizungstyp))
							  .List<Nachheizungstyp>();
			}
		}

		public virtual Nachheizungstyp GetBackupHeat(string backupHeat)
		{
			using (var session = SessionFactory.OpenSession())
			{
				// UniqueResult gives null when no type has this Name and throws when several
				// match.
				return session.CreateCriteria(typeof(Nachheizungstyp))
							  .Add(Restrictions.Eq("Name", backupHeat))
							  .UniqueResult<Nachheizungstyp>();
			}
		}

		public virtual Modulierungsart GetBurnerModulation(int modulationType)
		{
			using (var session = SessionFactory.OpenSession())
			{
				// Matches on Kennung rather than Name, with the same null-or-throw behavior as
				// GetBackupHeat.
				return session.CreateCriteria(typeof(Modulierungsart))
							  .Add(Restrictions.Eq("Kennung", modulationType))
							  .UniqueResult<Modulierungsart>();
			}
		}
		#endregion
	}
}
