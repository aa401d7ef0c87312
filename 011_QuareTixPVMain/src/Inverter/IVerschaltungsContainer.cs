/*
 * Declares a container for inverter wiring. It keeps a company list and, keyed by company Guid, a
 * name list for each company. It adds companies for module areas, loads its table and check view,
 * and reacts to wiring changes.
 */
using QuareTix.PV.Main;
using QuareTix.PV.Main.DB;
using QuareTix.PV.Main.PvField;
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Inverter
{
	public interface IVerschaltungsContainer
	{
		List<DdItem> CompanyList
		{
			get;
			set;
		}

		Dictionary<Guid, List<DdItem>> NameListForCompany
		{
			get;
			set;
		}

		void AddCompany(Guid comp, ModuleAreaList areaList);

		void LoadTable();

		void ChangedVerschaltung();

		void LoadPruefung();
	}
}
