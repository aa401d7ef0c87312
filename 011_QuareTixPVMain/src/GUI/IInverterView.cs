/*
 * Declares an inverter page view that refreshes itself and receives a changed PV system.
 */
using QuareTix.PV.Main.Inverter;

namespace QuareTix.PV.Main.GUI
{
	public interface IInverterView
	{
		void UpdatePage();

		void ChangedVerschaltung(PvSystem newSystem);
	}
}
