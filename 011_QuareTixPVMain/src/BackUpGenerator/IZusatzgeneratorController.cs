/*
 * Exposes power and current bounds for an additional generator, plus a product predicate whose
 * behaviour depends on an IsActive flag.
 */
using QuareTix.PV.Contracts;
using System;

namespace QuareTix.PV.Main.BackUpGenerator
{
	public interface IZusatzgeneratorController
	{
		double MinLeistung
		{
			get;
		}

		double MaxLeistung
		{
			get;
		}

		double MinEmpLeistung
		{
			get;
		}

		double MaxEmpLeistung
		{
			get;
		}

		double MinStrom
		{
			get;
		}

		double MaxStrom
		{
			get;
		}

		Func<IProduct, bool> GetFilter(bool IsActive);
	}
}
