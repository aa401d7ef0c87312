/*
 * Declares the port interface of a subcomponent that Inselnetz components use: a current input, a
 * SOC input, an integer load-strategy input, a boolean availability port, a current output, a
 * voltage output and a nominal power parameter. No behaviour is defined here, so the ports only
 * carry values that the owning component reads and writes. Port names are built from the instance
 * name plus a suffix, so two instances with different names get distinct port names.
 */
using System.Runtime.CompilerServices;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
	public class AnschlussCluster : SubComponent
	{
		public Port<double> InIcluster_ist;
		public Port<double> InSOC;
		public Port<int> InLoadStrategy;
		public Port<bool> GeneratorVorhanden;
		public Port<double> OutIcluster_soll;
		public Port<double> OutUcluster;
		public Parameter<double> Pnenn;
		/// <summary>
		/// Plain field rather than a port, so it is not connected through the port mechanism;
		/// nothing here writes it.
		/// </summary>
		public double SOC;
		
		[MethodImpl(MethodImplOptions.NoInlining)]
		public AnschlussCluster(Component parent, string name) : base(parent, name)
		{
            base.TypesOfComponentThatUseThisClass.Add(typeof(Inselnetz));
			InIcluster_ist = new Port<double>(this, name + " I_IST", parent.Info, CurrentContext.Instance, PortClassification.InPort);
            InSOC = new Port<double>(this, name + " SOC", parent.Info, SOCContext.Instance, PortClassification.InPort);
            InLoadStrategy = new Port<int>(this, name + " ModountSelect status", parent.Info, YesNo.Instance, PortClassification.InPort);
            // Unlike the other ports, this one is created without a PortClassification argument.
            GeneratorVorhanden = new Port<bool>(this, name + " ModountSelect availability", parent.Info, YesNo.Instance);
            OutIcluster_soll = new Port<double>(this, name + " I_SOLL", parent.Info, CurrentContext.Instance, PortClassification.OutPort);
            OutUcluster = new Port<double>(this, name + " U_Cluster", parent.Info, VoltageContext.Instance, PortClassification.OutPort);
			Pnenn = new Parameter<double>(this, "Nominal Power of the Modount", PowerContext.Instance);
		}
	}
}
