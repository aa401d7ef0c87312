/*
 * Defines result containers for a battery cluster and for a PV module, each a bundle of
 * SimulationResult series. Every series is created in the constructor with a fixed Quantity, so
 * unit conversion and formatting pick the matching unit.
 */
#region Using Directives

using QuareTix.Common.UnitConversion;
#endregion

#region Main

namespace QuareTix.PV.Main.Simulation
{
    public class ClusterResult
    {
        public SimulationResult SOC;
        public SimulationResult BatterieSchonbetrieb;
        public SimulationResult Zyklenbelastung;
        public SimulationResult LebensdauerBatterie;

        public ClusterResult()
        {
            // SOC and Zyklenbelastung are percent quantities and the other two are dimensionless;
            // changing a Quantity changes both the conversion and the unit symbol shown.
            SOC = new SimulationResult(Quantity.Prozent);
            BatterieSchonbetrieb = new SimulationResult(Quantity.Dimensionlos);
            Zyklenbelastung = new SimulationResult(Quantity.Prozent);
            LebensdauerBatterie = new SimulationResult(Quantity.Dimensionlos);
        }

    }

    public class PVModuleResult
    {
        public SimulationResult Modultemperatur;
        public SimulationResult EinstrahlungGeneigt;
        public SimulationResult EinstrahlungGeneigtOhneVerschattungUndReflexion;

        public PVModuleResult()
        {
            EinstrahlungGeneigt = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
            EinstrahlungGeneigtOhneVerschattungUndReflexion = new SimulationResult(Quantity.FlaechenbezogeneEnergie);
            Modultemperatur = new SimulationResult(Quantity.Temperatur);
        }

    }
}
#endregion
