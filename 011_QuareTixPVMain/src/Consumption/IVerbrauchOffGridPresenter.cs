/*
 * Declares a presenter that loads a consumption list from a plant XML document and turns value
 * arrays into a DataTable. It also starts an import selection dialog, whose chosen values are read
 * back with ValuesFromImportSelection.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Xml;

namespace QuareTix.PV.Main.Consumption
{
	public interface IVerbrauchOffGridPresenter
	{
		Verbrauchsliste LoadSystem(XmlDocument plant);

		DataTable SetDataTable(List<double[]> werte);

		bool StartImportSelectionDlg(Guid selectedId, double totalConsumption);

		Consumption2Calc ValuesFromImportSelection();
	}
}
