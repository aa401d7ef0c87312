/*
 * Assembles the simulation plant for a grid-connected PV system. A main distributor is added
 * first. Then comes either a battery branch wired to the grid node, the load and a feed-in
 * limiter, or one of two grid-only layouts chosen by whether consumption is modelled. The meteo
 * components and the PV system are added last. The meteo step returns a value that the PV build
 * needs, so it must run before it.
 */
using System;
using QuareTix.Common;
using QuareTix.PV.Calculation.Simulation;

namespace QuareTix.PV.Main.Simulation
{
    public class PVOnGridPlantBuilder : SimulationFrameworkPlantBuilder
    {
        public override Plant BuildPlant(ModelClass model)
        {
            // Replaces any plant from an earlier call, so each build starts empty and the same
            // builder can be reused.
            plant = new Plant();

            var gesVert = AddGesamtverteiler();

            if (model.SystemData.HasBatterySytem)
            {
                var node = AddNetz(model.ACNetz.NetzSpannung.Value);
                var load = AddVerbraucher("", model.VerbrauchData.KeinPrio);
                var battery = AddBattery(model.BatterySystem);
                var battSys = AddBatterySystem(model.BatterySystem);
                var einspAbreg = AddEinspeiseAbregler();
                // Battery and battery system are joined by two connections with swapped port
                // roles, one for each direction of power flow.
                plant.AddConnection(battery.Name, battSys.Name, SimDict.port_InP, SimDict.port_OutP_batt);
                plant.AddConnection(battery.Name, battSys.Name, SimDict.port_OutP, SimDict.port_InP_batt);
                // Midpoint of the SOC limits, passed with the SOC connection. For example, MaxSoc
                // 0.9 and MinSoc 0.1 give (0.9 + 0.1) / 2 = 0.5. It is rounded to 5 decimals and
                // formatted culture-invariant, so the decimal separator is always a point.
                string socnormalized =
                    Math.Round((model.BatterySystem.MaxSoc.Value + model.BatterySystem.MinSoc.Value) / 2.0, 5).ToInvString();

                plant.AddConnection(battery.Name, battSys.Name, SimDict.port_SOC10, SimDict.port_SOC,
                                    socnormalized);
                plant.AddConnection(battery.Name, battSys.Name, SimDict.port_CBatt, SimDict.port_CBatt);


                plant.AddConnection(load.Name, battSys.Name, SimDict.port_P,SimDict.port_P_load);

                // One connection carries the grid node's voltage output. The added ports let the
                // load, the battery system (grid and PV side), the distributor and the limiter all
                // read that same signal.
                var connection =
                    plant.AddConnection(load.Name,node.Name,
                                        SimDict.port_InU, SimDict.port_OutUnetz);
                connection.AddPort(battSys.Name,SimDict.port_U_grid);
                connection.AddPort(gesVert.Name,SimDict.port_InU0);
                connection.AddPort(battSys.Name,SimDict.port_U_pv);
                connection.AddPort(einspAbreg.Name,SimDict.port_InUNetz);

                // Current path to the grid: battery system grid current, then the feed-in limiter,
                // then the grid node's current input.
                plant.AddConnection(battSys.Name,einspAbreg.Name,
                                    SimDict.port_I_grid,SimDict.port_InI);


                plant.AddConnection(einspAbreg.Name, node.Name,
                                         SimDict.port_OutI, SimDict.port_InInetz);

                // The distributor's output current enters the battery system as its PV current.
                plant.AddConnection(gesVert.Name, battSys.Name,
                                    SimDict.port_OutI0,SimDict.port_I_pv);
            }
            else
            {
                if (model.SystemData.HasConsumption)
                {
                    BuildNetzEigenverbrauch(gesVert, model.ACNetz.NetzSpannung.Value , model.VerbrauchData.KeinPrio);
                
                }
                else
                {
                    BuildNetz(gesVert, model.ACNetz.NetzSpannung.Value);
                }
            }
            // The spectral-mismatch loss is passed as an invariant string. The returned value is
            // handed to the PV system build.
            double anlSpan = AddMeteoComponentsHorizontal(model.Meteo.GetMeteoFile, model.Meteo.VerlusteDurchSpektrumsAbweichung.Value.ToInvString());
            BuildPVSytem(model, gesVert, anlSpan);

            return plant;
        }
    }
}
