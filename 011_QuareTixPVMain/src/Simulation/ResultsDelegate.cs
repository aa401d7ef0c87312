/*
 * Defines a callback that delivers simulation log entries, a time array and the simulation result.
 */
using QuareTix.PV.Main;
using System.Collections.Generic;

namespace QuareTix.PV.Main.Simulation
{
	public delegate void ResultsDelegate(List<SimulationManagerLogging> values, double[] time, SimulationResult result);
}
