/*
 * Plain result holders for battery, off-grid, inverter and inverter energy-balance outputs, plus a
 * simulation message type. Each constructor of the result classes creates every SimulationResult
 * field with its quantity, so a fresh instance has no null result fields. The fields are public
 * and can be replaced afterwards.
 */
using System;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Contracts;

namespace QuareTix.PV.Main.Simulation
{
	/// <summary>
	/// Holds battery results; the constructor assigns each field its own quantity.
	/// </summary>
	public class BatteryResults
	{
		public SimulationResult Soc;

		public SimulationResult Soc10;

		public SimulationResult Zyklenbelastung;

		public SimulationResult BatteryPVCharge;

		public SimulationResult BatteryGridCharge;

		public SimulationResult BatteryDischarge;

		public SimulationResult Lebensdauer;

		public BatteryResults()
		{
			// Soc, Soc10 and Zyklenbelastung are percentages, the three charge and discharge flows
			// are energies, and Lebensdauer is dimensionless.
			Soc = new SimulationResult(Quantity.Prozent);
			Soc10 = new SimulationResult(Quantity.Prozent);
			Zyklenbelastung = new SimulationResult(Quantity.Prozent);
			BatteryPVCharge = new SimulationResult(Quantity.Energie);
			BatteryGridCharge = new SimulationResult(Quantity.Energie);
			BatteryDischarge = new SimulationResult(Quantity.Energie);
			Lebensdauer = new SimulationResult(Quantity.Dimensionlos);
		}
	}

	/// <summary>
	/// Holds off-grid results, mostly energies.
	/// </summary>
	public class OffGridResults
	{
		public SimulationResult Zusatzgeneratorenergie;

		public SimulationResult Brennstoffverbrauch;

		public SimulationResult ClusterEnergyGiven;

		public SimulationResult ClusterEnergyTaken;

		public SimulationResult PVGeneratorenergie_geregelt;

		public SimulationResult Systemwirkungsgrad;

		public SimulationResult Systemverluste;

		public SimulationResult PVGeneratorenergieAC;

		public SimulationResult SpezJahresErtrag;

		public SimulationResult WrStandBy;

		public OffGridResults()
		{
			Zusatzgeneratorenergie = new SimulationResult(Quantity.Energie);
			// Fuel use is the only volume quantity in this file.
			Brennstoffverbrauch = new SimulationResult(Quantity.Volumen);
			ClusterEnergyGiven = new SimulationResult(Quantity.Energie);
			ClusterEnergyTaken = new SimulationResult(Quantity.Energie);
			PVGeneratorenergie_geregelt = new SimulationResult(Quantity.Energie);
			// The system efficiency is a percentage; the losses are energies like the other flows
			// here.
			Systemwirkungsgrad = new SimulationResult(Quantity.Prozent);
			Systemverluste = new SimulationResult(Quantity.Energie);
			PVGeneratorenergieAC = new SimulationResult(Quantity.Energie);
			// SpezJahresErtrag is created with the plain energy quantity, the same as in
			// InverterResult.
			SpezJahresErtrag = new SimulationResult(Quantity.Energie);
			WrStandBy = new SimulationResult(Quantity.Energie);
		}
	}

	public class InverterResult
	{
		/// <summary>
		/// Not set by the constructor, so it stays zero until assigned.
		/// </summary>
		public double DCPower;

		public SimulationResult PR;

		public SimulationResult PVGeneratorenergieAC;

		public SimulationResult PVGeneratorenergieACNetto
		{
			get
			{
				// Nothing is stored: the sum of the AC energy and the standby result is formed on
				// every read, so replacing either field changes later reads.
				return SimulationResult.Summe(PVGeneratorenergieAC, WrStandBy);
			}
		}

		public SimulationResult SpezJahresErtrag;

		public SimulationResult WrStandBy;

		public SimulationResult MeteoReflexion;

		public SimulationResult MeteoGlobalAufModul;

		public InverterResult()
		{
			// PR is the only percentage here; the other results are energies.
			PR = new SimulationResult(Quantity.Prozent);
			PVGeneratorenergieAC = new SimulationResult(Quantity.Energie);
			SpezJahresErtrag = new SimulationResult(Quantity.Energie);
			WrStandBy = new SimulationResult(Quantity.Energie);
			MeteoReflexion = new SimulationResult(Quantity.Energie);
			MeteoGlobalAufModul = new SimulationResult(Quantity.Energie);
		}
	}

	public class SimulationsMeldung
	{
		public string Id { get; set; }

		public string Message { get; set; }

		public ErrorType Type { get; set; }

		/// <summary>
		/// Stores the three values as given, without checks; the public setters allow later
		/// changes.
		/// </summary>
		public SimulationsMeldung(string id, string message, ErrorType type)
		{
			Id = id;
			Message = message;
			Type = type;
		}
	}

	/// <summary>
	/// Groups the steps of an inverter energy balance, from input energy to fed-in energy.
	/// </summary>
	public class EnergiebilanzResultsWr
	{
		public SimulationResult EB_WR0_EingangsEnergie;

		public SimulationResult EB_WR1_AbweichungUzuUnenn;

		public SimulationResult EB_WR2_DCAC;

		public SimulationResult EB_WR3_Eigenverbrauch;

		public SimulationResult EB_WR3_ZusätzlicheAbregelung;

		public SimulationResult EB_WR4_VerkabelungAC;

		public SimulationResult EB_WR5_PVEnergieAC;

		public SimulationResult EB_WR6_EingespeisteEnergie;

		public EnergiebilanzResultsWr()
		{
			// All eight balance steps share the energy quantity.
			EB_WR0_EingangsEnergie = new SimulationResult(Quantity.Energie);
			EB_WR1_AbweichungUzuUnenn = new SimulationResult(Quantity.Energie);
			EB_WR2_DCAC = new SimulationResult(Quantity.Energie);
			EB_WR3_Eigenverbrauch = new SimulationResult(Quantity.Energie);
			EB_WR3_ZusätzlicheAbregelung = new SimulationResult(Quantity.Energie);
			EB_WR4_VerkabelungAC = new SimulationResult(Quantity.Energie);
			EB_WR5_PVEnergieAC = new SimulationResult(Quantity.Energie);
			EB_WR6_EingespeisteEnergie = new SimulationResult(Quantity.Energie);
		}
	}
}
