/*
 * Checks a battery model against fixed ranges. Each check adds one keyed message to a shared
 * dictionary and returns false on its first failure. CheckProduct chains the checks with && in the
 * order resistance, capacities, cell voltage, self-discharge, so it stops at the first failure and
 * adds at most one entry. Dictionary.Add throws if the key is already there, so running the same
 * check twice on one dictionary fails when both runs report an error. CheckCapacities also
 * reorders the model's list in place.
 */
using System;
using System.Collections.Generic;

namespace QuareTix.PV.Calculation
{
	public class PVBatterieVerification
	{
		private PVBatterieCalculationModel Model { get; set; }

		public PVBatterieVerification(PVBatterieCalculationModel pvBatterieCalculationModel)
		{
			Model = pvBatterieCalculationModel;
		}

		/// <summary>
		/// Accepts values from 0.001 through 100.0 inclusive.
		/// </summary>
		public bool CheckResistance(Dictionary<string, string> errorList)
		{
			double internalResistance = Model.InternalResistance;
			if (internalResistance < 0.001)
			{
				errorList.Add("PVBattery/InternalResistance", Properties.Resource.RS_BattVerification_InnenwiderstandZuKlein + "(< 0,01mOhm)");
				return false;
			}
			if (internalResistance > 100.0)
			{
				errorList.Add("PVBattery/InternalResistance", Properties.Resource.RS_BattVerification_InnenwiderstandZuGross + "(> 10kOhm)");
				return false;
			}
			return true;
		}

		public bool CheckCellVoltage(Dictionary<string, string> errorList)
		{
			// The value is rounded to whole volts before comparing, using round-half-to-even. So
			// 1.5 and 2.5 both round to 2 and pass, 2.4 passes, and 2.6 becomes 3 and fails.
			double cellVoltage = Math.Round(Model.RatedVoltage, 0);
			if (Math.Abs(cellVoltage - 2.0) > 1E-06)
			{
				errorList.Add("PVBattery/Unom", Properties.Resource.RS_BattVerification_Zellspannung + "(== 2 V)");
				return false;
			}
			return true;
		}

		public bool CheckSelfDischarge(Dictionary<string, string> errorList)
		{
			double selfDischarge = Model.SelfDischarge;
			// Accepts values from 0.1 through 10.0 inclusive.
			if (selfDischarge < 0.1)
			{
				errorList.Add("PVBattery/SelfDischarge", Properties.Resource.RS_BattVerification_SelbstentladungZuKlein + "(< 0,1 %)");
				return false;
			}
			if (selfDischarge > 10.0)
			{
				errorList.Add("PVBattery/SelfDischarge", Properties.Resource.RS_BattVerification_SelbstentladungZuGross + "(> 10 %)");
				return false;
			}
			return true;
		}

		public bool CheckCapacities(Dictionary<string, string> errorList)
		{
			// Sorting by duration puts neighbours in order for the tests below; the sort does not
			// keep a fixed order for equal durations.
			Model.DurationCapacities.Sort((Tuple<double, double> t1, Tuple<double, double> t2) => t1.Item1.CompareTo(t2.Item1));
			for (int i = 0; i < Model.DurationCapacities.Count; i++)
			{
				// Capacities must not decrease as duration grows; a drop fails either when the
				// previous entry is checked forward or when the current one is checked backward.
				if ((i > 0 && Model.DurationCapacities[i].Item2 < Model.DurationCapacities[i - 1].Item2) || (i < Model.DurationCapacities.Count - 2 && Model.DurationCapacities[i].Item2 > Model.DurationCapacities[i + 1].Item2))
				{
					errorList.Add("PVBattery/DurationCapacities", Properties.Resource.RS_BattVerification_KapazitaetenNichtKleiner);
					return false;
				}
				// A capacity within 1e-6 of zero fails; this runs after the order test for the
				// same index.
				if (Math.Abs(Model.DurationCapacities[i].Item2 - 0.0) < 1E-06)
				{
					errorList.Add("PVBattery/DurationCapacities", Properties.Resource.RS_DieBatteriekapazitaetenKoennenNicht0Sein);
					return false;
				}
				if (i > 0)
				{
					double previousDuration = Model.DurationCapacities[i - 1].Item1;
					double duration = Model.DurationCapacities[i].Item1;
					double previousRate = Model.DurationCapacities[i - 1].Item2 / previousDuration;
					double rate = Model.DurationCapacities[i].Item2 / duration;
					// Derives an exponent from the ratio of durations and of discharge rates, e.g.
					// (10 h, 100) and (20 h, 120) give rates 10 and 6, exponent = ln(0.5)/ln(0.6) ≈
					// 1.36.
					double exponent = Math.Log(previousDuration / duration) / Math.Log(rate / previousRate);
					// The exponent must lie between 1.0 and 1.4 inclusive, but only when the
					// earlier duration is above 1.
					if (previousDuration > 1.0 && (exponent < 1.0 || exponent > 1.4))
					{
						errorList.Add("PVBattery/DurationCapacities", Properties.Resource.RS_BattVerification_KapazitaetsverlaufUngueltig);
						return false;
					}
				}
			}
			return true;
		}

		public bool CheckProduct(Dictionary<string, string> errorList)
		{
			return CheckResistance(errorList) && CheckCapacities(errorList) && CheckCellVoltage(errorList) && CheckSelfDischarge(errorList);
		}
	}
}
