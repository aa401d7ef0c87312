/*
 * Declares a results view that accepts result strings and a diagram through write-only properties.
 */
using System.Collections.Generic;

namespace QuareTix.PV.Main.GUI
{
	public interface IErgebnisView
	{
		List<string> Ergebnisse
		{
			set;
		}

		Diagramm DiagrammResults
		{
			set;
		}
	}
}
