/*
 * Proposes battery-inverter clusters and battery wiring for the stored consumption profile. The
 * constructor copies peak consumption power, its duration, phase count and grid voltage from the
 * model singleton once, and every later call sizes against those copies. GetnumberInv filters the
 * catalogue inverters by phase support and rated voltage and finds an inverter count per type. A
 * chosen result then goes to GetVerschaltung, which works out series and parallel battery strings
 * per battery type and merges neighbouring equal clusters. Both results are sorted ascending, by
 * summed use share or by total battery capacity.
 */
using QuareTix.Common.UnitConversion;
using QuareTix.Common;
using QuareTix.PV.Calculation;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Properties;
using QuareTix.PV.Main.Units;
using QuareTix.PV.ViewModels;
using System;
using System.Collections.Generic;
using System.Linq;

namespace QuareTix.PV.Main.Cluster
{
	internal class BatteryInvConfigurationController : IBatteryInvConfigurationController
	{
		private readonly int anzahlPhasen;

		private readonly float netzSpannung;

		private readonly double maxLeistungWatt;

		private readonly double maxLeistungZeit;

		public string Phasen
		{
			// A phase count of two is shown as split phase. Any other count is formatted into the
			// per-phase text.
			get { return ((anzahlPhasen != 2) ? string.Format(Resources.RS_Phasig, anzahlPhasen) : Resources.RS_SplitPhase); }
		}

		public string Leistung
		{
			// Power in the user's unit with one decimal, then a slash and the peak duration in
			// hours.
			get { return maxLeistungWatt.ToUserValueAndUnitWithDecimalPlaces(1, Quantity.Leistung) + "/" + maxLeistungZeit + "h"; }
		}

		public string Spannung
		{
			get { return netzSpannung.ToUserValueAndUnitWithDecimalPlaces(0, Quantity.Spannung); }
		}

		public BatteryInvConfigurationController()
		{
			// Rounded to whole watts, and every sizing comparison below uses this rounded value.
			maxLeistungWatt = QuareTix.PV.Main.ModelClass.Instance.VerbrauchData.VerbrauchsleistungMaxWatt.Round(0);
			maxLeistungZeit = QuareTix.PV.Main.ModelClass.Instance.VerbrauchData.VerbrauchsleistungMaxZeit;
			anzahlPhasen = QuareTix.PV.Main.ModelClass.Instance.ACNetz.AnzahlPhasen.Value;
			netzSpannung = QuareTix.PV.Main.ModelClass.Instance.ACNetz.NetzSpannung.Value.ToFloat();
		}

		public List<List<Cluster>> GetnumberInv(out string message)
		{
			message = string.Empty;
			// Without consumption data or a positive peak there is nothing to size, so an empty
			// list comes back with a message.
			if (!QuareTix.PV.Main.ModelClass.Instance.VerbrauchData.Verbrauch.Vorhanden || QuareTix.PV.Main.ModelClass.Instance.VerbrauchData.VerbrauchsleistungMaxWatt <= 0.0)
			{
				message = Resources.RS_MeldungKeinVerbrauch;
				return new List<List<Cluster>>();
			}
			// The catalogue is sorted by rated power, highest first. The final stable sort keeps
			// this order among ties.
			List<BatterieInvDb2Calc> inverters = new BatterieInvService().GetAllBatterieInvForCalculation().OrderByDescending((BatterieInvDb2Calc inv) => inv.AC_RatedPower_25C).ToList();
			List<List<Cluster>> list = GetverschaltungInvionierung(inverters);
			if (list.Count == 0)
			{
				message = Resources.RS_KeineBatterieWRVerschaltung;
				return new List<List<Cluster>>();
			}
			return list;
		}

		/// <summary>
		/// Picks the rating that matches the peak duration: up to 0.5 h the 30-minute power, above
		/// 1 h the continuous rated power, otherwise the 60-minute power. For example, 0.75 h uses
		/// AC_60MinPower.
		/// </summary>
		private double GetInvPower(BatterieInvDb2Calc inverter, double zeit)
		{
			if (zeit <= 0.5)
			{
				return inverter.AC_30MinPower;
			}
			if (zeit > 1.0)
			{
				return inverter.AC_RatedPower_25C;
			}
			return inverter.AC_60MinPower;
		}

		private Cluster CreateCluster(BatterieInvDb2Calc inverter, double powerOfInv, double requiredPower, int anzahlWR)
		{
			// Ratio of installed to required power. For example, two 3000 W inverters for a 5000 W
			// peak give 1.2.
			double userPercentige = powerOfInv * anzahlWR / requiredPower;
			return new Cluster(anzahlWR, inverter, 1, 1, null, userPercentige, 1);
		}

		private List<List<Cluster>> GetverschaltungInvionierung(List<BatterieInvDb2Calc> usedinvList)
		{
			List<List<Cluster>> list = new List<List<Cluster>>();
			double spanungAC = QuareTix.PV.Main.ModelClass.Instance.ACNetz.NetzSpannung.Value;
			if (anzahlPhasen == 1)
			{
				// These filters change the caller's list in place.
				usedinvList.RemoveAll((BatterieInvDb2Calc inv) => !inv.Can1PhaseSystems);
			}
			if (anzahlPhasen == 2)
			{
				usedinvList.RemoveAll((BatterieInvDb2Calc inv) => !inv.Can2PhaseSystems);
			}
			if (anzahlPhasen == 3)
			{
				usedinvList.RemoveAll((BatterieInvDb2Calc inv) => !inv.Can3PhaseSystems);
			}
			if (anzahlPhasen == 1 || anzahlPhasen == 3)
			{
				usedinvList.RemoveAll((BatterieInvDb2Calc inv) => inv.AC_RatedVoltage != spanungAC);
			}
			else if (anzahlPhasen == 2)
			{
				// For split phase, the rated voltage may equal the grid voltage or half of it, for
				// example 120 V units on a 240 V grid.
				usedinvList.RemoveAll((BatterieInvDb2Calc inv) => inv.AC_RatedVoltage != spanungAC && inv.AC_RatedVoltage * 2.0 != spanungAC);
			}
			if (anzahlPhasen == 1)
			{
				foreach (BatterieInvDb2Calc item in usedinvList)
				{
					BatterieInvDb2Calc invType = item;
					List<Cluster> clusters = new List<Cluster>();
					double powerOfInv = GetInvPower(invType, maxLeistungZeit);
					int anzahlWR;
					// Finds the smallest count that reaches the peak. At 2200 W per unit and a
					// 5000 W peak the count stops at 3, giving 6600 W.
					for (anzahlWR = 1; powerOfInv * (double)anzahlWR < maxLeistungWatt; anzahlWR++)
					{
					}
					// A type is dropped when it needs more units than its single-phase parallel
					// limit.
					if (anzahlWR <= invType.MaxNumberParallel1Phase)
					{
						clusters.Add(CreateCluster(invType, powerOfInv, maxLeistungWatt, anzahlWR));
					}
					if (clusters.Count > 0)
					{
						list.Add(clusters);
					}
				}
			}
			else if (anzahlPhasen == 2)
			{
				foreach (BatterieInvDb2Calc item in usedinvList)
				{
					BatterieInvDb2Calc invType = item;
					List<Cluster> clusters = new List<Cluster>();
					double powerOfInv = GetInvPower(invType, maxLeistungZeit);
					// Split phase uses 2 units, or 4 if 2 fall short. MaxNumberParallel2Phase is
					// compared doubled, so it counts pairs.
					int anzahlWR = 2;
					if (powerOfInv * (double)anzahlWR < maxLeistungWatt)
					{
						anzahlWR = 4;
					}
					if (powerOfInv * (double)anzahlWR >= maxLeistungWatt && invType.MaxNumberParallel2Phase * 2.0 >= (double)anzahlWR)
					{
						clusters.Add(CreateCluster(invType, powerOfInv, maxLeistungWatt, anzahlWR));
					}
					if (clusters.Count > 0)
					{
						list.Add(clusters);
					}
				}
			}
			else if (anzahlPhasen == 3)
			{
				foreach (BatterieInvDb2Calc item in usedinvList)
				{
					BatterieInvDb2Calc invType = item;
					List<Cluster> clusters = new List<Cluster>();
					double powerOfInv = GetInvPower(invType, maxLeistungZeit);
					int anzahlWR = 3;
					// With only one three-phase set allowed, the type fits only if three units
					// cover the peak.
					if (invType.MaxNumberParallel3Phase == 1.0)
					{
						if (powerOfInv * (double)anzahlWR >= maxLeistungWatt)
						{
							clusters.Add(CreateCluster(invType, powerOfInv, maxLeistungWatt, 3));
						}
					}
					else
					{
						// One cluster of three units is added per set, each with its own share. At
						// 2000 W per unit and a 10000 W peak, this gives two sets at 0.6 each,
						// summing to 1.2.
						clusters.Add(CreateCluster(invType, powerOfInv, maxLeistungWatt, 3));
						while (powerOfInv * (double)anzahlWR < maxLeistungWatt && (double)anzahlWR < invType.MaxNumberParallel3Phase * 3.0)
						{
							anzahlWR += 3;
							clusters.Add(CreateCluster(invType, powerOfInv, maxLeistungWatt, 3));
						}
						// If the set limit is reached before the peak is covered, the type is
						// discarded.
						if (powerOfInv * (double)anzahlWR < maxLeistungWatt)
						{
							clusters.Clear();
						}
					}
					if (clusters.Count > 0)
					{
						list.Add(clusters);
					}
				}
			}
			// Options with the least total oversizing come first, and ties go to the one with
			// fewer clusters.
			return list.OrderBy((List<Cluster> cList) => cList.Sum((Cluster cl) => cl.PercentigeUse)).ThenBy((List<Cluster> cList) => cList.Count)
				.ToList();
		}

		public List<List<Cluster>> GetVerschaltung(double faktor, int monatsAuswahl, List<BatterieDb2Calc> batterieListe, List<Cluster> batterieWR, out string message)
		{
			message = "";
			Verbrauchsliste verbrauch = QuareTix.PV.Main.ModelClass.Instance.VerbrauchData.Verbrauch;
			double tagesVerbrauch;
			// A selection above 1 is a month index offset by 2. A selection of 1 uses the month
			// with peak load. Anything else uses the mean consumption value times 24.
			if (monatsAuswahl > 1)
			{
				tagesVerbrauch = verbrauch.TagesDurchschnittFuerMonat(monatsAuswahl - 2);
			}
			else if (monatsAuswahl == 1)
			{
				tagesVerbrauch = verbrauch.TagesDurchschnittFuerMonat(verbrauch.MonatMitMaximalerLeistung);
			}
			else
			{
				tagesVerbrauch = verbrauch.Average() * 24.0;
			}
			List<List<Cluster>> list = new List<List<Cluster>>();
			foreach (BatterieDb2Calc batterieDb2Calc in batterieListe)
			{
				// Uses the capacity at the curve point where Value1 is 10. First throws if the
				// curve has no such point.
				double capacity = batterieDb2Calc.CapacityCurrentCurve1.First((TupelViewModel<double, double> v) => v.Value1 == 10.0).Value2;
				double haeufigkeitGesamt = batterieWR.Sum((Cluster cl) => cl.Haeufigkeit);
				List<Cluster> clusters = new List<Cluster>();
				// Daily energy is split across inverter clusters in proportion to each cluster's
				// share of this total rated AC power.
				double leistungGesamt = batterieWR.Sum((Cluster cl) => cl.AnzahlWR * cl.WRType.AC_RatedPower_25C);
				foreach (Cluster cluster in batterieWR)
				{
					int dcInvVoltage = (int)cluster.WRType.Batt_RatedInputVoltage;
					int strangSpannung = (int)(batterieDb2Calc.RatedVoltage * batterieDb2Calc.NumberOfCellsSerie);
					// The battery string voltage must divide the inverter's DC input voltage
					// exactly. For example, 48 / 12 gives 4 in series, while a remainder skips the
					// cluster.
					int anzahlSeriell = Math.DivRem(dcInvVoltage, strangSpannung, out int remainder);
					if (remainder != 0)
					{
						continue;
					}
					double leistungsAnteil = (double)cluster.AnzahlWR * cluster.WRType.AC_RatedPower_25C / leistungGesamt;
					double strangEnergie = (double)strangSpannung * capacity * (double)anzahlSeriell;
					double benoetigteEnergie = tagesVerbrauch * leistungsAnteil * faktor;
					// Only 80% of string energy counts as usable. Take 12 V, 4 in series and 100
					// Ah, which gives 4800, so 3840 usable; a need of 9000 gives ceil(2.34) = 3
					// parallel strings.
					int anzahlParallel = (int)Math.Ceiling(benoetigteEnergie / (strangEnergie * 0.8));
					// More than three parallel strings rules this cluster out for this battery
					// type.
					if (anzahlParallel > 3)
					{
						continue;
					}
					Cluster newCluster = new Cluster(cluster.AnzahlWR, cluster.WRType, anzahlSeriell, anzahlParallel, batterieDb2Calc, cluster.PercentigeUse, (int)haeufigkeitGesamt);
					newCluster.BatterieCapacity = (double)anzahlParallel * (double)anzahlSeriell * capacity;
					clusters.Add(newCluster);
				}
				// A battery type is kept only when every inverter cluster got a valid wiring.
				if (clusters.Count >= batterieWR.Count)
				{
					list.Add(MergeClusters(clusters));
				}
			}
			// Configurations with the smallest total battery capacity come first.
			return list.OrderBy((List<Cluster> cList) => cList.Sum((Cluster cl) => cl.BatterieCapacity)).ToList();
		}

		/// <summary>
		/// Collapses each run of adjacent clusters with the same inverter type, inverter count and
		/// battery type into the run's last element. That element gets the run length as
		/// Haeufigkeit and its PercentigeUse multiplied by it. Clusters that are equal but not
		/// adjacent stay separate.
		/// </summary>
		private List<Cluster> MergeClusters(List<Cluster> Verschaltung)
		{
			int haeufigkeit = 1;
			List<Cluster> list = new List<Cluster>();
			int i = 0;
			while (i < Verschaltung.Count)
			{
				if (Verschaltung.Count != 1)
				{
					if (i < Verschaltung.Count - 1)
					{
						Cluster current = Verschaltung[i];
						Cluster next = Verschaltung[i + 1];
						// The clusters are compared by reference equality, and the matching
						// objects are changed in place.
						if (current.WRType == next.WRType && current.AnzahlWR == next.AnzahlWR && current.BattType == next.BattType)
						{
							haeufigkeit++;
						}
						else
						{
							current.Haeufigkeit = haeufigkeit;
							current.PercentigeUse = current.PercentigeUse * (double)haeufigkeit;
							haeufigkeit = 1;
							list.Add(current);
						}
					}
					else
					{
						Cluster last = Verschaltung[i];
						last.Haeufigkeit = haeufigkeit;
						last.PercentigeUse = last.PercentigeUse * (double)haeufigkeit;
						haeufigkeit = 1;
						list.Add(last);
					}
				}
				else
				{
					// A single-element input is returned unchanged, with Haeufigkeit and
					// PercentigeUse left as they were.
					list = Verschaltung;
				}
				i++;
			}
			return list;
		}
	}
}
