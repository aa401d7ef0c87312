/*
 * Holds the battery inputs that PVBatterieVerification reads; each pair is taken there as
 * (duration, capacity), and the constructor starts that list empty.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Calculation
{
	public class PVBatterieCalculationModel
	{
		public double InternalResistance { get; set; }

		public double RatedVoltage { get; set; }

		public double SelfDischarge { get; set; }

		public List<Tuple<double, double>> DurationCapacities { get; set; }

		public PVBatterieCalculationModel()
		{
			DurationCapacities = new List<Tuple<double, double>>();
		}
	}
}
