/*
 * Declares a model holding a list of tariff components that can be read and replaced.
 */
using QuareTix.PV.Contracts.Model;
using System.Collections.Generic;

namespace QuareTix.PV.Main.EconomyPVSOL
{
	public interface ITariffModel
	{
		List<Tariff> Components
		{
			get;
			set;
		}
	}
}
