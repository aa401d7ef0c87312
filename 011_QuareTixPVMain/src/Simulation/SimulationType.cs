/*
 * Enumerates the simulation kinds: grid-connected variants, radiation per square metre, off-grid
 * and best orientation.
 */
namespace QuareTix.PV.Main.Simulation
{
	public enum SimulationType
	{
		OnGrid,
		OnGridEigenverbrauch,
		OnGrid1Modul,
		RadiationPerSquareMeter,
		OffGrid,
		BestOrientation
	}
}
