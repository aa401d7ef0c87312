/*
 * Reattaches an entity to a new NHibernate session and forces one lazy collection to load before
 * that session closes.
 */
using NHibernate;
using System.Collections;

namespace QuareTix.Database.Helper
{
	public static class CollectionInitializer
	{
		public static void InitializeCollection(NHibernateSessionFactory sessionFactory, object entity, ICollection collectionField)
		{
			using (NHibernate.ISession session = sessionFactory.OpenSession())
			{
				session.Update(entity);
				NHibernate.NHibernateUtil.Initialize(collectionField);
			}
		}
	}
}
