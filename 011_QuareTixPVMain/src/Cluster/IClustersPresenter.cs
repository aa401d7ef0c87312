/*
 * Declares a presenter for choosing among cluster wirings: it counts and lists them, splits them
 * into pages and returns the wirings of one page, copies a selected cluster, and applies the
 * chosen wiring when the dialog is left. InitNumbers produces the aFrom and aTo bounds in the form
 * that GetPagewirings takes.
 */
using QuareTix.PV.Main;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Cluster
{
	public interface IClustersPresenter
	{
		int CountVerschaltungen
		{
			get;
		}

		double IstAutonomieZeit
		{
			get;
		}

		ClusterModel CopyCluster(ClusterModel SelectedCluster);

		List<ClusterkonfigurationModel> GetVerschaltungen();

		void InitNumbers(int Num, int VS_ProSeite, int WiringCount, out int aTo, out int aFrom);

		List<List<Cluster>> GetPagewirings(int aFrom, int aTo, List<List<Cluster>> Wirings);

		void LeaveDialog(ClusterkonfigurationModel Verschaltung, List<Cluster> clusterConfig);
	}
}
