/*
 * Groups the simulation results with the report settings, and the constructor creates an empty
 * instance of each.
 */
namespace QuareTix.PV.Main.Results
{
	using System.Diagnostics.CodeAnalysis;
	using QuareTix.PV.Main.Presentation;
	using QuareTix.PV.Main.Simulation;

	public class ResultModel
	{
		public ResultModel()
		{
			ReportConfig = new ReportModel();
			SimulationResults = new SimulationResults();
		}

		public SimulationResults SimulationResults { get; set; }

		public ReportModel ReportConfig { get; set; }
	}
}
