/*
 * Caps the power fed into the grid at MaxLeistung. Each step multiplies the incoming current by
 * the grid voltage, limits that product, and passes on the current that carries the limited power.
 * The energy cut off in that step is written to the EinspeiseAbregelung sum port.
 */
using System;
using System.Runtime.CompilerServices;
using QuareTix.Simulation;

namespace QuareTix.SimulationElectricalSystems
{
	public class EinspeiseAbregler : Component
	{
		public Parameter<double> MaxLeistung;

		public Port<double> InI;

		public Port<double> InUNetz;

		public Port<double> OutI;

		public SumPort EinspeiseAbregelung;

		[MethodImpl(MethodImplOptions.NoInlining)]
		public EinspeiseAbregler(string name, SimulationInfo info)
			: base(name, info)
		{
			MaxLeistung = new Parameter<double>(this, HiddenStrings.HiddenStringTable.Get(14208));
			InI = new Port<double>(this, HiddenStrings.HiddenStringTable.Get(14234), info, CurrentContext.Instance, PortClassification.InPort);
			InUNetz = new Port<double>(this, HiddenStrings.HiddenStringTable.Get(14244), info, VoltageContext.Instance, PortClassification.InPort);
			OutI = new Port<double>(this, HiddenStrings.HiddenStringTable.Get(14262), info, CurrentContext.Instance, PortClassification.OutPort);
			EinspeiseAbregelung = new SumPort(this, HiddenStrings.HiddenStringTable.Get(14274), info, EnergyContext.Instance, PortClassification.OutPort);
		}

		[MethodImpl(MethodImplOptions.NoInlining)]
		protected override SimulationStatus SimulateTimeStep(ref double? requestedStepSize, ref double? requestedNextStepSize)
		{
			SimulationStatus result = SimulationStatus.Waiting;
			// The output is written only when both current and grid voltage are new; otherwise the
			// step waits for them.
			if (InI.NewValueAvailable && InUNetz.NewValueAvailable)
			{
				// E.g. 10 A at 230 V gives 2300; with MaxLeistung at 2000, OutI becomes 2000/230 ≈
				// 8.70 and the cut energy is (10 − 8.70)·230·StepSize = 300·StepSize. Power at or
				// below the cap passes through unchanged and cuts nothing.
				double leistung = InI.NewValue * InUNetz.NewValue;
				double begrenzteLeistung = Math.Min(leistung, MaxLeistung.Value);
				double begrenzterStrom = begrenzteLeistung / InUNetz.NewValue;
				OutI.NewValue = begrenzterStrom;
				EinspeiseAbregelung.NewValue = (InI.NewValue - begrenzterStrom) * InUNetz.NewValue * base.info.StepSize;
				result = SimulationStatus.Done;
			}
			return result;
		}

	}
}
