/*
 * Manages the two child collections of a heat pump, test points and operating limits, each
 * operation using a short-lived session. InitializeCollectionsOf reattaches a detached heat pump
 * to a fresh session so both lazy collections load while that session is open. The delete methods
 * remove children from the in-memory set and from the database, and flush at once.
 */
using Iesi.Collections.Generic;
using QuareTix.Database.Helper;
using QuareTix.Database.Interfaces;
using QuareTix.Database.Model.Common;
using QuareTix.Database.Model.Heatpump;
using NHibernate;
using NHibernate.Criterion;

namespace QuareTix.Database.Repositories
{
	public class HeatpumpRepository : ProductRepository<Waermepumpe>, IHeatpumpRepository
	{
		#region Commands
		public override void InitializeCollectionsOf(Product product)
		{
			base.InitializeCollectionsOf(product);
			Waermepumpe waermepumpe = (Waermepumpe)product;
			using (ISession session = SessionFactory.OpenSession())
			{
				// Update attaches the detached instance to this session; without it, lazy
				// initialization has no open session to load through.
				session.Update(waermepumpe);
				if (!NHibernateUtil.IsInitialized(waermepumpe.Pruefpunkte))
				{
					NHibernateUtil.Initialize(waermepumpe.Pruefpunkte);
				}
				if (!NHibernateUtil.IsInitialized(waermepumpe.Einsatzgrenzen))
				{
					NHibernateUtil.Initialize(waermepumpe.Einsatzgrenzen);
				}
			}
		}

		public void DeleteEinsatzgrenze(Waermepumpe waermepumpe, Einsatzgrenze einsatzgrenze)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				waermepumpe.Einsatzgrenzen.Remove(einsatzgrenze);
				session.Delete(einsatzgrenze);
				session.Flush();
			}
		}

		public void DeleteAllEinsatzgrenzen(Waermepumpe waermepumpe)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				// Each child is deleted while iterating, and the set is replaced only after the
				// loop, so the loop never changes the collection it walks.
				foreach (Einsatzgrenze einsatzgrenze in waermepumpe.Einsatzgrenzen)
				{
					session.Delete(einsatzgrenze);
				}
				waermepumpe.Einsatzgrenzen = new HashedSet<Einsatzgrenze>();
				session.Flush();
			}
		}

		public void DeletePruefpunkt(Waermepumpe waermepumpe, Pruefpunkt pruefpunkt)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				waermepumpe.Pruefpunkte.Remove(pruefpunkt);
				session.Delete(pruefpunkt);
				// Unlike the Einsatzgrenze deletes, this method also saves or updates the owning
				// heat pump.
				session.SaveOrUpdate(waermepumpe);
				session.Flush();
			}
		}

		public void DeleteAllPruefpunkte(Waermepumpe waermepumpe)
		{
			using (ISession session = SessionFactory.OpenSession())
			{
				foreach (Pruefpunkt pruefpunkt in waermepumpe.Pruefpunkte)
				{
					session.Delete(pruefpunkt);
				}
				waermepumpe.Pruefpunkte = new HashedSet<Pruefpunkt>();
				session.SaveOrUpdate(waermepumpe);
				session.Flush();
			}
		}
		#endregion

	}
}
