/*
 * Declares a controller that reports phase, power and voltage as strings and builds candidate
 * lists of cluster wirings, passing explanatory text back through out parameters.
 */
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.ViewModels;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Cluster
{
	public interface IBatteryInvConfigurationController
	{
		string Phasen
		{
			get;
		}

		string Leistung
		{
			get;
		}

		string Spannung
		{
			get;
		}

		List<List<Cluster>> GetVerschaltung(double autonomieZeit, int auslegungsfenster, List<BatterieDb2Calc> batterieListe, List<Cluster> batterieWR, out string infos);

		List<List<Cluster>> GetnumberInv(out string info);
	}
}
