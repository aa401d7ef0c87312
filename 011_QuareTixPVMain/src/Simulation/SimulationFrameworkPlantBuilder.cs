/*
 * Turns the project model (module fields, inverter wiring, cables, weather file, batteries,
 * clusters, consumers, generator and 3D shading files) into a simulation Plant. Most Add methods
 * create a Component or Part, set its parameters as strings formatted with ToInvString, and
 * register it; Connect methods then link named ports. Subclasses implement BuildPlant and set the
 * call order. Shared Connection fields let later calls fan one output out to more inputs through
 * AddPort, so AddMeteoComponentsHorizontal must run before the inclined-radiation and inverter
 * steps, a temperature source before AddPVGenerator, and AddInselnetz before a backup generator is
 * attached. BuildPVSytem walks the module fields and then every wiring and inverter type, down to
 * trackers, PV fields, modules and energy-balance zones, and reads per-module shading from two
 * binary files.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using System.IO;
using QuareTix.Common;
using QuareTix.Common.UnitConversion;
using QuareTix.PV.Calculation.Simulation;
using QuareTix.PV.Main.Battery;
using QuareTix.PV.Main.BackUpGenerator;
using QuareTix.PV.Main.Cable;
using QuareTix.PV.Main.Cluster;
using QuareTix.PV.Main.Consumption;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.Model.Simulation;
using QuareTix.PV.Main.Netz;
using QuareTix.PV.Main.PvField;
using QuareTix.PV.Main.Units;
using QuareTix.PV.ViewModels;
using Abschattungsgrad = QuareTix.PV.Main.Model.Simulation.ShadingEntity.Abschattungsgrad;

namespace QuareTix.PV.Main.Simulation
{
    public abstract class SimulationFrameworkPlantBuilder
    {
        /// <summary>
        /// Weather, horizontal-radiation and sun-position components set by
        /// AddMeteoComponentsHorizontal. RadiationHorizontal is later the source for the energy
        /// balance's horizontal input and for the inverters' kt input, so those steps need it set
        /// first.
        /// </summary>
        protected Component Meteo;
        protected Component RadiationHorizontal;
        protected Component SunCoordinates;

        /// <summary>
        /// Plant under construction, which every Add and Connect helper writes into. The
        /// constructor leaves it null, so a subclass has to assign it in BuildPlant before calling
        /// any helper, or the helpers throw NullReferenceException.
        /// </summary>
        protected Plant plant = null;

        /// <summary>
        /// Separator placed between list values by JoinValues, GetReihe, GetHalbeStundeReihe,
        /// SplitIToC and the efficiency strings. JoinValues and GetReihe strip only one leading
        /// character, so the separator must stay a single character.
        /// </summary>
        protected string valueSeparator;
        /// <summary>
        /// Set by the caller to turn 3D shading off. BuildPVSytem then loads no shading files, and
        /// AddPVRefModul writes zero diode losses.
        /// </summary>
        public bool SimulateWithoutShadow;
        /// <summary>
        /// Both are overwritten by BuildPVSytem. ShadingAvailableIn3D becomes true only when the
        /// project has 3D, the direct-shading file exists and direct shading is present.
        /// SimulateWithShadows also needs SimulateWithoutShadow to be false.
        /// </summary>
        public bool ShadingAvailableIn3D;
        public bool SimulateWithShadows;

        /// <summary>
        /// Fan-out connections from the sun-position and horizontal-radiation components. Each is
        /// created once in AddMeteoComponentsHorizontal, and later calls add further sink ports to
        /// it instead of making new connections.
        /// </summary>
        private Connection ConnectionMeteoSunCoordinatesAzimuth;
        private Connection ConnectionMeteoSunCoordinatesHeight;
        private Connection ConnectionRadiationDiffus;
        private Connection ConnectionRadiationDirekt;
        private Connection ConnectionMeteoSunCoordinatesExtraterr;
        /// <summary>
        /// Temperature source connection. Whichever of AddMeteoComponentsHorizontal or
        /// AddTemperatureComponent ran last owns it, and AddPVGenerator attaches the generator's
        /// ambient-temperature input to it.
        /// </summary>
        private Connection ConnectionMeteoTemp;

        /// <summary>
        /// Reflection output of the most recent module field, set by the energy-balance overload of
        /// AddMeteoComponentsInclined. The energy-balance overload of AddRefModulWithRadiation adds
        /// the reference module's irradiance input to it right afterwards, so the two calls must
        /// stay paired per field.
        /// </summary>
        private Connection ConnectionKollektorRadiationRefModul;
        private Connection ConnectionKollektorRadiationDiffusRefModul;

        /// <summary>
        /// ConnectionMeteoEinstrahlung carries the measured irradiance from the weather component.
        /// ConnectionHorizontalEnergiebilanz is created on the first module field and extended for
        /// every later one.
        /// </summary>
        private Connection ConnectionMeteoEinstrahlung;
        private Connection ConnectionHorizontalEnergiebilanz;

        /// <summary>
        /// ConnectionRadiationKt is created for the first inverter and extended for each later one.
        /// ConnectionBatterySocControl is set by AddInselnetz and reused by
        /// AddBackUpGeneratorToInselnetz.
        /// </summary>
        private Connection ConnectionRadiationKt;
        private Connection ConnectionBatterySocControl;

        /// <summary>
        /// Subclasses assemble the whole plant from the model here with the helpers below; the
        /// result is also readable through Plant.
        /// </summary>
        public abstract Plant BuildPlant(ModelClass model);

        /// <summary>
        /// Defaults are ';' as the list separator, shading enabled unless a caller sets
        /// SimulateWithoutShadow, and no plant yet.
        /// </summary>
        protected SimulationFrameworkPlantBuilder()
        {
            valueSeparator = ";";
            SimulateWithoutShadow = false;
            ShadingAvailableIn3D = true;
            SimulateWithShadows = true;
            plant = null;
        }

        /// <summary>
        /// The helpers use this property and the plant field interchangeably; both refer to the
        /// same object.
        /// </summary>
        public Plant Plant
        {
            get
            {
                return plant;
            }
        }

        /// <summary>
        /// Adds a terminal part for one cluster to the island grid, named AnschlussCluster[0] plus
        /// the cluster id, with the battery inverter's AC rated power as its nominal power.
        /// ConnectClusterInselnetz later wires its ports to the cluster.
        /// </summary>
        private static Part AddAnschlussCluster(Component netz, int clusterId, ClusterModel clusterModel)
        {
            double nominalPower = clusterModel.BattWechselrichter.Parameter.AC_RatedPower_25C;

            Part anschlussCluster = netz.AddPart(SimDict.AnschlussCluster[0] + clusterId, SimDict.AnschlussCluster[1]);
            anschlussCluster.AddParameter(SimDict.pn_Pnenn, nominalPower.ToInvString());
            return anschlussCluster;
        }

        /// <summary>
        /// Builds the off-grid lead battery for one cluster. The capacity curve goes out as two
        /// parallel lists in the same order: Value2 as capacities and Value1 as currents. The
        /// maximum depth of discharge comes from the inverter's stage-1 SOC, given in percent:
        /// SocStufe1 30 gives 1 - 0.3 = 0.7. averageSocValue is not written here.
        /// </summary>
        protected Component AddBleiBatterieOffGrid(int clusterNr, ClusterModel cluster, string averageSocValue)
        {
            Component txt = new Component(SimDict.Batterie[0] + clusterNr.ToInvString(), SimDict.BleiBatterie[1], SimDict.BleiBatterie[2]);

            txt.AddParameter(SimDict.pn_batt_CNenn, cluster.Batterie.Cnenn.ToInvString());
            txt.AddParameter(SimDict.pn_batt_C,
                JoinValues(cluster.Batterie.BatterieDBParameter.CapacityCurrentCurve1.Select(b => b.Value2.ToInvString()).ToList())); //C
            txt.AddParameter(SimDict.pn_batt_t,
                JoinValues(cluster.Batterie.BatterieDBParameter.CapacityCurrentCurve1.Select(b => b.Value1.ToInvString()).ToList())); //I
            txt.AddParameter(SimDict.pn_batt_DODmax, (1.0 - (cluster.BattWechselrichter.SocStufe1.Value / 100)).ToInvString());
            txt.AddParameter(SimDict.pn_batt_Ri, cluster.Batterie.BatterieDBParameter.InternalResistance.ToInvString());
            txt.AddParameter(SimDict.pn_batt_Selbstentladung, cluster.Batterie.BatterieDBParameter.Selfdischarge.ToInvString());
            // Cycle life at the four DOD points below is scaled from the rated LifeCycles by
            // construction type. With LifeCycles 1000, a ConstructionIdGeschlossen battery gets
            // 3600;1680;1000;600 and any other type 2200;1000;590;400. Both branches must keep
            // four entries to match the DOD list.
            List<double> cyclesAt = new List<double>();
            if (cluster.Batterie.BatterieDBParameter.ConstructionId == BatterieDb2Calc.ConstructionIdGeschlossen)
            {
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles * 3.6);
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles * 1.68); //Bereich dod 0.5-0.7
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles); //Bereich dod 0.7-0.9 
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles * 0.6); //Bereich >0.9
            }
            else
            {
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles * 2.2); // Bereich dod 0.4-0.5
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles); // Bereich dod 0.5-0.7
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles * 0.59); //Bereich dod 0.7-0.9
                cyclesAt.Add(cluster.Batterie.BatterieDBParameter.LifeCycles * 0.4); //Bereich dod 0.9-1.0            
            }
            txt.AddParameter(SimDict.pn_batt_ZyklenAnzahl,
                JoinValues(cyclesAt.Select(c => c.ToInvString()).ToList()));

            // DOD points that pair with the four cycle counts above, in the same order.
            txt.AddParameter(SimDict.pn_batt_ZyklenDOD, "0.4;0.5;0.7;0.9");
            txt.AddParameter(SimDict.pn_batt_BauartId, cluster.Batterie.BatterieDBParameter.ConstructionId.ToString());
            // Battery strings are written as parallel cells and batteries in series as serial
            // cells.
            txt.AddParameter(SimDict.pn_batt_AnzahlZellenParallel, cluster.AnzahlBattStraenge.ToInvString());
            txt.AddParameter(SimDict.pn_batt_AnzahlZellenSeriell, cluster.AnzahlBattReihe.ToInvString());

            plant.ComponentInterfaces.Add(txt);
            return txt;
        }

        /// <summary>
        /// Alternative battery model for one cluster, with charge and discharge efficiency,
        /// self-discharge and state variables. SplitIToC puts the capacity curve's Value1 into i
        /// and Value2 into c, so C_y and I_x pair up the same way as in AddBleiBatterieOffGrid. The
        /// SOC state starts at the given average, SOH at 1 and the cycle load at 0.
        /// </summary>
        protected Component AddBatteryOffGrid(int clusterNr, ClusterModel cluster, string averageSocValue)
        {
            Component battery = new Component(SimDict.Batterie[0] + clusterNr.ToInvString(),
                SimDict.Batterie[1], SimDict.Batterie[2]);
            battery.AddParameter(SimDict.pn_ReihenBatterien, cluster.AnzahlBattReihe.ToInvString());
            battery.AddParameter(SimDict.pn_ParallelBatterien, cluster.AnzahlBattStraenge.ToInvString());
            battery.AddParameter(SimDict.pn_Bauart, cluster.Batterie.BatterieDBParameter.ConstructionId.ToString());

            battery.AddParameter(SimDict.pn_LadeWK, cluster.Batterie.BatterieDBParameter.ChargeEfficiency.ToInvString());
            battery.AddParameter(SimDict.pn_EntladeWK, cluster.Batterie.BatterieDBParameter.DischargeEfficiency.ToInvString());
            battery.AddParameter(SimDict.pn_Selbstentladung, cluster.Batterie.BatterieDBParameter.Selfdischarge.ToInvString());

            string i;
            string c;
            SplitIToC(cluster.Batterie.BatterieDBParameter.CapacityCurrentCurve1, out i, out c);

            battery.AddParameter(SimDict.pn_C_y, c);
            battery.AddParameter(SimDict.pn_I_x, i);

            battery.AddParameter(SimDict.pn_ReihenZellen, cluster.Batterie.BatterieDBParameter.NumberOfCellsSerie.ToInvString());
            battery.AddParameter(SimDict.pn_U0_nenn, cluster.Batterie.BatterieDBParameter.RatedVoltage.ToInvString());
            battery.AddParameter(SimDict.pn_Ri_nenn, cluster.Batterie.BatterieDBParameter.InternalResistance.ToInvString());
            battery.AddParameter(SimDict.pn_Zyklen, cluster.Batterie.BatterieDBParameter.LifeCycles.ToInvString());

            battery.AddStateVariable(SimDict.var_SOC, averageSocValue);
            battery.AddStateVariable(SimDict.var_SOH, "1");
            battery.AddStateVariable(SimDict.var_Zyklenbelastung, "0");
            Plant.ComponentInterfaces.Add(battery);
            return battery;
        }

        /// <summary>
        /// Builds the controller for one battery-inverter cluster from the inverter, battery and
        /// charge-stage settings of the cluster model.
        /// </summary>
        protected Component AddCluster(int clusterNr, ClusterModel clusterModel)
        {
            Component cluster = new Component(SimDict.ClusterV2[0] + clusterNr,
                SimDict.ClusterV2[1], SimDict.ClusterV2[2]);

            // Joins the inverter efficiency curve into an x list (Value1) and a y list (Value2).
            // Every point except the last gets a trailing separator and the last gets none. The
            // curve needs at least one point; with none, ElementAt(-1) throws.
            string x = "";
            string y = "";
            List<TupelViewModel<double, double>> efficiencies = clusterModel.BattWechselrichter.Parameter.EfficiencyCalc1;
            for (int i = 0; i <= efficiencies.Count - 2; i++)
            {
                TupelViewModel<double, double> eff = efficiencies.ElementAt(i);
                x += eff.Value1.ToInvString() + valueSeparator;
                y += eff.Value2.ToInvString() + valueSeparator;
            }

            TupelViewModel<double, double> lastEff = efficiencies.ElementAt(efficiencies.Count - 1);
            x += lastEff.Value1.ToInvString();
            y += lastEff.Value2.ToInvString();

            // Bank capacity is the number of strings times one battery's nominal capacity: 3
            // strings of 200 give 600. Batteries in series do not change this value.
            double batteryCapacity = clusterModel.AnzahlBattStraenge * clusterModel.Batterie.Cnenn;

            cluster.AddParameter(SimDict.pn_KpBatterie, batteryCapacity.ToInvString());
            cluster.AddParameter(SimDict.pn_WK_y, y);
            cluster.AddParameter(SimDict.pn_Auslastung_x, x);
            cluster.AddParameter(SimDict.pn_P_StandBy, clusterModel.BattWechselrichter.Parameter.Consumption_Standby.ToInvString());
            cluster.AddParameter(SimDict.pn_P_OhneLast, clusterModel.BattWechselrichter.Parameter.Consumption_WithoutLast.ToInvString());

            // Maximum AC currents are power divided by rated voltage. For example, 4600 / 230 = 20
            // for the rated current, and the same formula with the 30-minute power gives Imax30.
            double impCurWr = clusterModel.BattWechselrichter.Parameter.AC_RatedPower_25C / clusterModel.BattWechselrichter.Parameter.AC_RatedVoltage;
            double impCurWr30 = clusterModel.BattWechselrichter.Parameter.AC_30MinPower / clusterModel.BattWechselrichter.Parameter.AC_RatedVoltage;
            cluster.AddParameter(SimDict.pn_Imax, impCurWr.ToInvString());
            cluster.AddParameter(SimDict.pn_Imax30, impCurWr30.ToInvString());

            cluster.AddParameter(SimDict.pn_Erholungszeit, "1");
            cluster.AddParameter(SimDict.pn_AnzahlWR, clusterModel.AnzahlWR.Value.ToInvString());

            double maxBatCharCur = clusterModel.BattWechselrichter.Parameter.Batt_MaxCurrent;
            cluster.AddParameter(SimDict.pn_ILadeMax, maxBatCharCur.ToInvString());

            cluster.AddParameter(SimDict.pn_TLade1, clusterModel.Batterie.Lade1.Value.ToInvString());
            cluster.AddParameter(SimDict.pn_TLade2, clusterModel.Batterie.Lade2.Value.ToInvString());
            cluster.AddParameter(SimDict.pn_TLade3, clusterModel.Batterie.Lade3.Value.ToInvString());

            // Charge voltages are per cell, so they are scaled by every cell in series, which is
            // cells per battery times batteries in series. With 6 cells and 4 batteries zell is
            // 24, and a per-cell value of 2.4 becomes 57.6.
            double zell = clusterModel.Batterie.BatterieDBParameter.NumberOfCellsSerie * clusterModel.AnzahlBattReihe;
            double ULade1 = clusterModel.Batterie.ULade1.Value * zell;
            double ULade2 = clusterModel.Batterie.ULade2.Value * zell;
            double ULade3 = clusterModel.Batterie.ULade3.Value * zell;
            double ULadeFloat = clusterModel.Batterie.ULadeFloat.Value * zell;

            cluster.AddParameter(SimDict.pn_ULade1, ULade1.ToInvString());
            cluster.AddParameter(SimDict.pn_ULade2, ULade2.ToInvString());
            cluster.AddParameter(SimDict.pn_ULade3, ULade3.ToInvString());
            cluster.AddParameter(SimDict.pn_ULadeFloat, ULadeFloat.ToInvString());

            cluster.AddParameter(SimDict.pn_Zyklus2, clusterModel.Batterie.Zyklus2.Value.ToInvString());
            cluster.AddParameter(SimDict.pn_Zyklus3, clusterModel.Batterie.Zyklus3.Value.ToInvString());

            cluster.AddParameter(SimDict.pn_T1Stufe1, clusterModel.BattWechselrichter.T1Stufe1.ToInvString());
            cluster.AddParameter(SimDict.pn_T2Stufe1, clusterModel.BattWechselrichter.T2Stufe1.ToInvString());
            // SOC stages are held in percent and passed as fractions, so 40 becomes 0.4.
            cluster.AddParameter(SimDict.pn_SOCStufe1, (clusterModel.BattWechselrichter.SocStufe1.Value / 100).ToInvString());

            cluster.AddParameter(SimDict.pn_T1Stufe2, clusterModel.BattWechselrichter.T1Stufe2.ToInvString());
            cluster.AddParameter(SimDict.pn_T2Stufe2, clusterModel.BattWechselrichter.T2Stufe2.ToInvString());
            cluster.AddParameter(SimDict.pn_SOCStufe2, (clusterModel.BattWechselrichter.SocStufe2.Value / 100).ToInvString());

            cluster.AddParameter(SimDict.pn_SOCStufe3, (clusterModel.BattWechselrichter.SocStufe3.Value / 100).ToInvString());
            
            // Generator presence is read from the global model rather than from this cluster, so
            // all clusters get the same flag.
            cluster.AddParameter(SimDict.pn_GeneratorVorhanden, ModelClass.Instance.SystemData.HasBackUpGenerator.ToInvString());

            Plant.ComponentInterfaces.Add(cluster);
            return cluster;           
        }

        /// <summary>
        /// Creates the island grid and its SOC-driven load shedding. The grid's old-SOC output
        /// becomes a fan-out connection stored in ConnectionBatterySocControl. One SOC controller
        /// per priority group joins it and switches the matching load-rejection input. The field
        /// has to be set here before AddBackUpGeneratorToInselnetz adds its own controller to the
        /// same connection.
        /// </summary>
        protected Component AddInselnetz(Component gesamtverteiler,
            VerbrauchModel verbrauch,
            double iMax,
            double netzSpannung,
            double kabelverluste)
        {
            Component inselNetz = new Component(SimDict.Inselnetz[0], SimDict.Inselnetz[1],
                SimDict.Inselnetz[2]);
            inselNetz.AddParameter(SimDict.pn_NetzSpannung, netzSpannung.ToInvString());
            inselNetz.AddParameter(SimDict.pn_Imax_AC, iMax.ToInvString());
            inselNetz.AddParameter(SimDict.pn_Kabelverluste, kabelverluste.ToInvString());

            ConnectionBatterySocControl = plant.AddConnection(inselNetz.Name, SimDict.port_OldSocOut);
            AddSocControl(inselNetz, ConnectionBatterySocControl, verbrauch.Prio1.Prio,
                SimDict.port_LastAbwurf1, SimDict.pn_LoadRejectionThreshold1);
            AddSocControl(inselNetz, ConnectionBatterySocControl, verbrauch.Prio2.Prio,
                SimDict.port_LastAbwurf2, SimDict.pn_LoadRejectionThreshold2);

            Plant.ComponentInterfaces.Add(inselNetz);

            // Links the main distributor's voltage input and current output to the island grid's
            // PV voltage output and PV set-current input.
            plant.AddConnection(gesamtverteiler.Name, inselNetz.Name, SimDict.port_InU0, SimDict.port_OutUpv);
            plant.AddConnection(gesamtverteiler.Name, inselNetz.Name, SimDict.port_OutI0, SimDict.port_InIpv_soll);

            return inselNetz;
        }

        protected void AddNoBackUpGeneratorToInselnetz(Component inselnetz)
        {
            inselnetz.AddParameter(SimDict.pn_GeneratorVorhanden, false.ToInvString());
        }

        /// <summary>
        /// Marks the generator as present, adds a SOC controller on the shared SOC connection that
        /// switches the generator on, and writes the load thresholds. The start and stop thresholds
        /// are multiplied by 1000. It needs AddInselnetz to have run first, because it uses
        /// ConnectionBatterySocControl.
        /// </summary>
        protected void AddBackUpGeneratorToInselnetz(ZusatzgeneratorModel zusatzGenerator, Component inselnetz)
        {
            inselnetz.AddParameter(SimDict.pn_GeneratorVorhanden, true.ToInvString());
            AddSocControl(inselnetz, ConnectionBatterySocControl, zusatzGenerator.SOCStart, SimDict.port_GeneratorAnWegenSOC, SimDict.pn_GeneratorControlTime);

            inselnetz.AddParameter(SimDict.pn_Gen_Last, zusatzGenerator.SOCStart.LastStart.Value.ToInvString());
            inselnetz.AddParameter(SimDict.pn_Gen_Last_obere, (zusatzGenerator.SOCStart.StartLastschwelle.Value * 1000).ToInvString());
            inselnetz.AddParameter(SimDict.pn_Gen_Last_untere, (zusatzGenerator.SOCStart.StoppLastschwelle.Value * 1000).ToInvString());
            inselnetz.AddParameter(SimDict.pn_Igen, zusatzGenerator.Generatorstrom.Value.ToInvString());
        }

       /// <summary>
       /// Builds a SOC controller and wires it both ways: its control input joins the shared SOC
       /// connection, and its on/off output drives the given rejection port. The controller is
       /// named SocControler[0] plus port_LoadRejectionTime, so each call on one plant needs a
       /// different value there to keep names distinct.
       /// </summary>
       private void AddSocControl(Component inselnetz, Connection connectionBatterySocControl, Prio socControl,
            string port_LoadRejection, string port_LoadRejectionTime)
        {
            Component socControler = MakeSocControl(port_LoadRejectionTime, socControl);
            connectionBatterySocControl.AddPort(socControler.Name, SimDict.port_Regelgroesse);
            plant.AddConnection(socControler.Name, inselnetz.Name, SimDict.port_OnOffOut, port_LoadRejection);
        }

        /// <summary>
        /// Encodes the daily window of a Prio setting as switch-point series for one year, in
        /// 900-second steps up to 31536000 seconds. Inside the window from Time1Secs to Time2Secs
        /// (seconds of day), flag 1 is written with SOC4 as the lower and SOC3 as the upper
        /// threshold. Outside it, flag 0 is written with SOC2 and SOC1. All SOC values are
        /// converted from percent to fractions rounded to five digits, and only changes are
        /// recorded.
        /// </summary>
        protected Component MakeSocControl(string verbraucherNr,
            Prio model)
        {
            int start_cumulated_seconds = 0;
            int InvStart = model.Time1Secs.ToInt();
            int InvEnd = model.Time2Secs.ToInt();
            // gString records whether the previous step was outside the window. It starts as the
            // opposite of the state at time 0, so the first step always writes an entry: a window
            // containing time 0 starts true and forces a flag-1 point, and any other window starts
            // false and forces a flag-0 point.
            bool gString = InvStart <= 0 && InvEnd > 0;
            string gSOCPrio1 = (model.SOC2.Value / 100.0).Round(5).ToInvString();
            string gSOCPrio1Anschl = (model.SOC1.Value / 100.0).Round(5).ToInvString();
            string gSOCPrio2 = (model.SOC4.Value / 100.0).Round(5).ToInvString();
            string gSOCPrio2Anschl = (model.SOC3.Value / 100.0).Round(5).ToInvString();
            StringBuilder gZeitreihe = new StringBuilder();
            StringBuilder gSOCPrio1Zeitreihe = new StringBuilder();
            StringBuilder gSOCPrio2Zeitreihe = new StringBuilder();
            Component socControl = new Component(SimDict.SocControler[0] + verbraucherNr, SimDict.SocControler[1],
                SimDict.SocControler[2]);
            // Example with the window 21600 to 79200: the entries are 0;0, 1;21600, 0;79200,
            // 1;108000 and so on, one pair of switches per day. If Time1Secs is not below
            // Time2Secs, no time of day falls inside the window, and the series holds only 0;0.
            for (int gTime = 0; gTime < 31536000; gTime = gTime + 900)
            {
                // Wraps the time of day back to zero every 86400 seconds, while gTime keeps
                // counting for the written time stamps.
                if (start_cumulated_seconds >= 86400)
                {
                    start_cumulated_seconds = 0;
                }
                if (start_cumulated_seconds < InvStart || start_cumulated_seconds >= InvEnd)
                {
                    //in Prio 2 Zeit
                    if (!gString)
                    {
                        gZeitreihe.Append(",0;" + gTime);
                        gSOCPrio1Zeitreihe.Append(",0;" + gSOCPrio1);
                        gSOCPrio2Zeitreihe.Append(",0;" + gSOCPrio1Anschl);
                    }
                    gString = true;
                }
                else
                {
                    //in Prio 1 Zeit
                    if (gString)
                    {
                        gZeitreihe.Append(",1;" + gTime);
                        gSOCPrio1Zeitreihe.Append(",1;" + gSOCPrio2);
                        gSOCPrio2Zeitreihe.Append(",1;" + gSOCPrio2Anschl);
                    }
                    gString = false;
                }
                start_cumulated_seconds = start_cumulated_seconds + 900;
            }
            // This drops the leading comma. The first time step always writes a switch point, so
            // the builder is never empty here.
            gZeitreihe.Remove(0, 1);
            gSOCPrio1Zeitreihe.Remove(0, 1);
            gSOCPrio2Zeitreihe.Remove(0, 1);
            // The time series and both threshold series have one entry per switch point, in the
            // same order. Each entry is written as flag;value, and entries are separated by
            // commas.
            socControl.AddParameter(SimDict.pn_ZeitReihe, gZeitreihe.ToString());
            socControl.AddParameter(SimDict.pn_UntereSchwelle, gSOCPrio1Zeitreihe.ToString());
            socControl.AddParameter(SimDict.pn_ObereSchwelle, gSOCPrio2Zeitreihe.ToString());
            Plant.ComponentInterfaces.Add(socControl);
            return socControl;
        }

        /// <summary>
        /// Builds the backup generator with its nominal power multiplied by 1000 and its
        /// consumption curve. For each point, Value1 is divided by 100 and rounded to two digits as
        /// load, and Value2 is divided by 1000 and rounded to five digits as consumption, so (50,
        /// 2500) yields 0.5 and 2.5.
        /// </summary>
        private Component AddZusatzgenerator(ZusatzgeneratorModel genModell)
        {
            Component generator = new Component(SimDict.Zusatzgenerator[0], SimDict.Zusatzgenerator[1], SimDict.Zusatzgenerator[2]);
            generator.AddParameter(SimDict.pn_Pnenn, (genModell.Parameter.AC_RatedPower * 1000.0).ToInvString());

            StringBuilder auslastString = new StringBuilder();
            StringBuilder kennlinienString = new StringBuilder();
            // Uses a literal ';' instead of valueSeparator and strips the trailing one. With an
            // empty curve, neither list parameter is written.
            if (genModell.Parameter.Consumption.Count > 0)
            {
                foreach (TupelViewModel<double, double> tupel in genModell.Parameter.Consumption)
                {
                    auslastString.Append(((tupel.Value1 / 100.0).Round(2)).ToInvString() + ";");
                    kennlinienString.Append(((tupel.Value2 / 1000.0).Round(5)).ToInvString() + ";");
                }
                generator.AddParameter(SimDict.pn_Verbrauch, kennlinienString.Remove(kennlinienString.Length - 1, 1).ToString());
                generator.AddParameter(SimDict.pn_Auslastung, auslastString.Remove(auslastString.Length - 1, 1).ToString());
            }

            Plant.ComponentInterfaces.Add(generator);
            return generator;
        }

        /// <summary>
        /// Adds an MPP tracker that does not limit the field: a voltage window of 0 to 1e6, DC
        /// limits of 1e6, and both efficiencies set to 1. Its tested DC power is fed back
        /// unchanged, through an output-equals-input component, into its own AC curtailment input.
        /// Neither component name carries an index, so two calls on one plant would repeat names.
        /// </summary>
        protected void AddIdealenMppTrackerPVFeld(Component pvGen, Part pvFeld)
        {
            Component ausgangGleichEingang = new Component(SimDict.AusgangGleichEingang[0], SimDict.AusgangGleichEingang[1], SimDict.AusgangGleichEingang[2]);
            plant.ComponentInterfaces.Add(ausgangGleichEingang);

            Component mppTracker = new Component(SimDict.MPPTracker[0], SimDict.MPPTracker[1], SimDict.MPPTracker[2]);

            double nom = 1000000;

            mppTracker.AddParameter(SimDict.pn_WRcheck, "0");
            mppTracker.AddParameter(SimDict.pn_Uwr_min, 0.ToInvString());
            mppTracker.AddParameter(SimDict.pn_Uwr_max, nom.ToInvString());
            mppTracker.AddParameter(SimDict.pn_P_DC_Nenn, (1).ToInvString());
            mppTracker.AddParameter(SimDict.pn_P_DC_Max, nom.ToInvString());
            mppTracker.AddParameter(SimDict.pn_I_DC_max, nom.ToInvString());
            mppTracker.AddParameter(SimDict.pn_ETA_Mpp_20, (1).ToInvString());
            mppTracker.AddParameter(SimDict.pn_ETA_Mpp_100, (1).ToInvString());

            Plant.ComponentInterfaces.Add(mppTracker);

            // Three links tie the tracker to the PV field part inside the generator: the tracker's
            // current goes to the field, and the field's characteristic and STC power go to the
            // tracker.
            plant.AddConnection(mppTracker.Name, pvGen.Name,
                SimDict.port_MPPTracker_OutIFeld, pvFeld.Name + SimDict.port_part_InIFeldTracker);

            plant.AddConnection(mppTracker.Name, pvGen.Name,
                SimDict.port_MPPTracker_InKennlinie, pvFeld.Name + SimDict.port_part_OutKennlinie);

            plant.AddConnection(mppTracker.Name, pvGen.Name,
                SimDict.port_InSTCPower, pvFeld.Name + SimDict.port_part_PVFeld_STCPower);

            plant.AddConnection(mppTracker.Name, ausgangGleichEingang.Name,
                SimDict.port_OutPDCTest, SimDict.port_WertIn);

            plant.AddConnection(mppTracker.Name, ausgangGleichEingang.Name,
                SimDict.port_InPDCmaxACAbregelung, SimDict.port_WertOut);
        }

        /// <summary>
        /// Creates one inverter component for a type within a wiring, named Wechselrichter[0] plus
        /// the wiring and type numbers. pn_AnzahlWR carries how many identical units it represents.
        /// Power ratings are converted with ToSIValue from kilowatts.
        /// </summary>
        private Component AddWechselrichter(int vschltgNr, int wechselrichterTypNr, WrObj wrType, double cosPhi, double abregelungsfaktor)
        {
            string wechselrichterName = SimDict.Wechselrichter[0] + vschltgNr + ":" + wechselrichterTypNr;

            Component wechselrichter = new Component(wechselrichterName, SimDict.Wechselrichter[1], SimDict.Wechselrichter[2]);

            int anzahlWrVomTyp = wrType.Haeufigkeit;
            wechselrichter.AddParameter(SimDict.pn_AnzahlWR, anzahlWrVomTyp.ToInvString());

            Inverter.InverterWrapper inverter = wrType.Inverter;

            double maxPDC = inverter.DcPowerRating.ToSIValue(Unit.Kilowatt);
            double activationPower = inverter.FeedInFrom.ToSIValue(Unit.Kilowatt);
            double pAcWr0 = inverter.MaxAcPower.ToSIValue(Unit.Kilowatt);
            double wattlessPower = inverter.StandbyConsumption.ToSIValue(Unit.Kilowatt);
            double nightConsumption = inverter.NightConsumption.ToSIValue(Unit.Kilowatt);

            wechselrichter.AddParameter(SimDict.pn_P_DC_Nenn, maxPDC.ToInvString());
            wechselrichter.AddParameter(SimDict.pn_P_DC_Start, activationPower.ToInvString());
            wechselrichter.AddParameter(SimDict.pn_S_AC_max, pAcWr0.ToInvString());
            wechselrichter.AddParameter(SimDict.pn_CosPhi, cosPhi.ToInvString());
            wechselrichter.AddParameter(SimDict.pn_P_StandBy, wattlessPower.ToInvString());
            wechselrichter.AddParameter(SimDict.pn_P_Nacht, nightConsumption.ToInvString());

            // With power optimizers, the deviation from nominal efficiency is written as zero
            // instead of the inverter's ChangeOfEta.
            if (wrType.HasLeistungsoptimierer)
            {
                wechselrichter.AddParameter(SimDict.pn_AbweichungNennwirkungsgrad, 0.0.ToInvString());
            }
            else
            {
                wechselrichter.AddParameter(SimDict.pn_AbweichungNennwirkungsgrad, inverter.ChangeOfEta.ToInvString());
            }
            wechselrichter.AddParameter(SimDict.pn_U_DC_Nenn, inverter.NominalVoltageDc.ToInvString());
            wechselrichter.AddParameter(SimDict.pn_AbregelungsFaktor, abregelungsfaktor.ToInvString());

            // The efficiency parameter is a fixed leading token '5' followed by the efficiencies
            // at the 5, 10, 20, 30, 50 and 100 load points. First throws InvalidOperationException
            // if the database entry lacks any of these six EtaX values.
            string eta = "5";
            string etaY1 = inverter.DbInverter.InvEfficiencyPoints.First(a => (a.EtaX == 5)).EtaY.ToInvString();
            string etaY2 = inverter.DbInverter.InvEfficiencyPoints.First(a => (a.EtaX == 10)).EtaY.ToInvString();
            string etaY3 = inverter.DbInverter.InvEfficiencyPoints.First(a => (a.EtaX == 20)).EtaY.ToInvString();
            string etaY4 = inverter.DbInverter.InvEfficiencyPoints.First(a => (a.EtaX == 30)).EtaY.ToInvString();
            string etaY5 = inverter.DbInverter.InvEfficiencyPoints.First(a => (a.EtaX == 50)).EtaY.ToInvString();
            string etaY6 = inverter.DbInverter.InvEfficiencyPoints.First(a => (a.EtaX == 100)).EtaY.ToInvString();

            wechselrichter.AddParameter(SimDict.pn_WK_Kenn, eta + valueSeparator + etaY1 + valueSeparator + etaY2 + valueSeparator
                 + etaY3 + valueSeparator + etaY4 + valueSeparator + etaY5 + valueSeparator + etaY6);

            wechselrichter.AddParameter(SimDict.pn_AnzahlPhasen, inverter.NumberOfPhases.ToInvString());

            Plant.ComponentInterfaces.Add(wechselrichter);
            return wechselrichter;
        }

        /// <summary>
        /// Creates an MPP tracker with the voltage window and current limit of input mppNr. The
        /// name is MPPTracker[0] plus the three numbers joined by colons; BuildPVSystem passes the
        /// wiring, inverter type and tracker numbers.
        /// </summary>
        private Component AddMPPTracker(int feldNr, int vschltgNr, int mppNr, Inverter.WrObj model)
        {

            string mppTrackerName = SimDict.MPPTracker[0] + feldNr + ":" + vschltgNr + ":" + mppNr;

            Component mppTracker = new Component(mppTrackerName, SimDict.MPPTracker[1], SimDict.MPPTracker[2]);

            mppTracker.AddParameter(SimDict.pn_WRcheck,
                "0");

            mppTracker.AddParameter(SimDict.pn_Uwr_min,
                model.Inverter.MppWrapperListe[mppNr].UmppMin.ToInvString());

            mppTracker.AddParameter(SimDict.pn_Uwr_max,
                model.Inverter.MppWrapperListe[mppNr].UmppMax.ToInvString());

            mppTracker.AddParameter(SimDict.pn_Leistungsoptimierer, model.HasLeistungsoptimierer.ToInvString());

            double nomDcPower = model.Inverter.DcPowerRating.ToSIValue(Unit.Kilowatt);
            double maxCurDc = model.Inverter.MppWrapperListe[mppNr].MaxCurrent;
            double maxCurrDcIfHasOnlyOneMppt = model.Inverter.MaxCurrentDc;

            // Nominal DC power is split by current share: DC rating times tracker current divided
            // by inverter DC current. A 30 A inverter with a 15 A tracker gives the tracker half
            // the rating. With fewer than two trackers, the inverter's total DC current is used
            // for both values, so the share is 1.
            if (model.Inverter.NumberOfMpPs < 2)
            {
                maxCurDc = maxCurrDcIfHasOnlyOneMppt;
            }
            double nomPowerlPerMppt = nomDcPower * (maxCurDc / maxCurrDcIfHasOnlyOneMppt);

            double maxPowerDc = model.Inverter.MaxDcPower.ToSIValue(Unit.Kilowatt);

            mppTracker.AddParameter(SimDict.pn_P_DC_Nenn, nomPowerlPerMppt.ToInvString());
            mppTracker.AddParameter(SimDict.pn_P_DC_Max, maxPowerDc.ToInvString());
            mppTracker.AddParameter(SimDict.pn_I_DC_max, maxCurDc.ToInvString());
            mppTracker.AddParameter(SimDict.pn_ETA_Mpp_20, model.Inverter.MatchingEtaMpp20.ToInvString());
            mppTracker.AddParameter(SimDict.pn_ETA_Mpp_100, model.Inverter.MatchingEtaMpp100.ToInvString());

            Plant.ComponentInterfaces.Add(mppTracker);
            return mppTracker;
        }

        /// <summary>
        /// Builds the DC side of one inverter type. It creates one boost stage, then a tracker for
        /// each occupied MPP input, and for each module field assigned to that input a PV field
        /// part, its energy-balance zone, its modules and its cabling. Free inputs get no
        /// components but are counted, because cable entries are indexed without them: with inputs
        /// [used, free, used], the third is mppNr 2 and uses cable entry 2 - 1 = 1. Returns the
        /// boost stage for ConnectWechselrichterHochsetzsteller.
        /// </summary>
        private Component BuildPVSystem(Component pvGen, List<ModuleArea> pvFields,
            int vschltgNr, int wechselrichterTypNr, int kabelIndex, WrObj wrType,
            CableModel kabelData, ACNetzModel acNetz, Component eBilanz,
            List<List<Abschattungsgrad>> dirShadows, List<double> difShadows)
        {
            Component mppTrackerBoost = AddHochsetzsteller(vschltgNr, wechselrichterTypNr);

            int mppNr = 0;
            int freeMpps = 0;
            foreach (MPPTracker mpp in wrType.MppListe)
            {
                if (!mpp.IsFree)
                {
                    Component mppTracker = AddMPPTracker(vschltgNr, wechselrichterTypNr, mppNr, wrType);

                    foreach (ModuleArea pvField in pvFields)
                    {
                        if (mpp.ModuleAreaID == pvField.ModulfeldId)
                        {
                            string leistungsoptimiererInfo = GetLeistungsoptimiererInfo(wrType, mppNr);

                            Part pvFeld = AddPvFeld(pvGen, vschltgNr, wechselrichterTypNr, mppNr,
                                freeMpps, mpp.Strings, kabelData,
                                acNetz, kabelIndex, leistungsoptimiererInfo);

                            Part bilanzPV = AddEBilanzZonePV(eBilanz, vschltgNr, wechselrichterTypNr, mppNr, pvField.ModulfeldId.ToString());

                            // Stores the field's position in pvFields on the MPP model as its
                            // weather index.
                            mpp.MeteoID = pvFields.IndexOf(pvField);
                            // The shading mapper is fetched only when direct-shading lists exist.
                            // Without it, AddPvModules writes modules with no shading series and
                            // zero diffuse shading.
                            MPP mppMapper = dirShadows == null ? null : ShadingEntity.Instance.GetMPPMapper(vschltgNr, wechselrichterTypNr, mppNr);
                            AddPvModules(pvGen, pvFeld, mpp.Strings, mpp.NumberInSeries, pvField.ModulfeldId.ToString(), mppMapper, dirShadows, difShadows);
                            ConnectMppTrackerPVFeld(mppTracker, pvGen, pvFeld, eBilanz, bilanzPV);

                            ConnectMPPTrackerModul(mppNr - freeMpps, kabelData, acNetz, pvFeld, kabelIndex);
                        }
                    }
                    // Each occupied tracker gets its own terminal part on the boost stage, even
                    // when no field matched its ModuleAreaID.
                    ConnectHochsetzstellerMPPTracker(mppTrackerBoost, mppTracker);
                }
                else
                {
                    freeMpps = freeMpps + 1;
                }
                mppNr = mppNr + 1;
            }
            return mppTrackerBoost;
        }
        
        /// <summary>
        /// Returns the optimizer description for a PV field: the tracker's maximum current and the
        /// higher of nominal DC voltage and tracker minimum voltage, each followed by the
        /// separator. For example, 13 A with 360 V nominal and 200 V minimum gives '13;360;'.
        /// Without optimizers it returns an empty string.
        /// </summary>
        private string GetLeistungsoptimiererInfo(WrObj wrType , int mppNr )
        {
            double umpp = wrType.Inverter.NominalVoltageDc > wrType.Inverter.MppWrapperListe[mppNr].UmppMin ? wrType.Inverter.NominalVoltageDc : wrType.Inverter.MppWrapperListe[mppNr].UmppMin;
            string iMax = wrType.Inverter.MppWrapperListe[mppNr].MaxCurrent.ToInvString();

            return wrType.HasLeistungsoptimierer ? iMax + valueSeparator + umpp.ToInvString() + valueSeparator : "";
        }

        /// <summary>
        /// Sets AC cable losses in one of two ways. In total-loss mode, resistance is zero and the
        /// AC grid model's total loss is written. Otherwise, the AC resistance of cable entry
        /// kabelIndex is written with zero total loss. With 3D and direct shading, the index is
        /// first mapped through ShadingEntity; in that mode AddWrToGesamtverteiler advances it by
        /// unit count instead of by one.
        /// </summary>
        private void AddACKabel(int kabelIndex, Component wechselrichter, CableModel kabelDaten, ACNetzModel acNetz)
        {
            if (acNetz.IsGesamtverlust)
            {
                wechselrichter.AddParameter(SimDict.pn_RkabelAC, 0.ToInvString());
                wechselrichter.AddParameter(SimDict.pn_Verlust_KabelGesamt, acNetz.Gesamtverlust.Value.ToInvString());
            }
            else
            {
                if (ModelClass.Instance.SystemData.Has3D && ModelClass.Instance.Visual3DModel.DirektAbschVorhanden)
                {
                    kabelIndex = ShadingEntity.Instance.GetKabelIndexModelClass(kabelIndex);
                }
                double rKabelAc = kabelDaten.Kabelliste[kabelIndex].GetWiderstandAc();
                wechselrichter.AddParameter(SimDict.pn_RkabelAC, rKabelAc.ToInvString());
                wechselrichter.AddParameter(SimDict.pn_Verlust_KabelGesamt, 0.ToInvString());
            }
        }

        private Component AddHochsetzsteller(int vschltgNr, int wechselrichterTypNr)
        {
            Component hochsetzsteller = new Component(SimDict.Wechselrichterhochsetzsteller[0] + vschltgNr + ":" + wechselrichterTypNr,
                SimDict.Wechselrichterhochsetzsteller[1], SimDict.Wechselrichterhochsetzsteller[2]);
            plant.ComponentInterfaces.Add(hochsetzsteller);
            return hochsetzsteller;
        }

        protected Component AddGesamtverteiler()
        {
            Component gesamtverteiler = new Component(SimDict.Verteiler[0], SimDict.Verteiler[1], SimDict.Verteiler[2]);
            plant.ComponentInterfaces.Add(gesamtverteiler);
            return gesamtverteiler;
        }

        /// <summary>
        /// Creates the public grid with its voltage and zero total losses; BuildNetz and
        /// BuildNetzEigenverbrauch wire it in.
        /// </summary>
        public Component AddNetz(double netzSpannung)
        {
            Component netz = new Component(SimDict.Netz[0], SimDict.Netz[1], SimDict.Netz[2]);
            netz.AddParameter(SimDict.pn_NetzSpannung, netzSpannung.ToInvString());
            netz.AddParameter(SimDict.pn_NetzGesamtVerluste, "0");
            Plant.ComponentInterfaces.Add(netz);
            return netz;
        }

        /// <summary>
        /// On-grid counterpart of AddBleiBatterieOffGrid, using the same curve, cycle-life and DOD
        /// scheme. Nominal capacity comes from C10, and SocMin is already a fraction, so SocMin 0.2
        /// gives DODmax 0.8. The four cycle counts must stay aligned with the four DOD points.
        /// </summary>
        public Component AddBattery(BatterySystemModel battSys)
        {
            BatterieDb2Calc batteryType = battSys.BatteryType;
            Component battery = new Component(SimDict.BleiBatterie[0], SimDict.BleiBatterie[1], SimDict.BleiBatterie[2]);
            battery.AddParameter(SimDict.pn_batt_CNenn, battSys.Battery.C10.ToInvString());
            battery.AddParameter(SimDict.pn_batt_C,
                JoinValues(batteryType.CapacityCurrentCurve1.Select(b => b.Value2.ToInvString()).ToList()));
            battery.AddParameter(SimDict.pn_batt_t,
                JoinValues(batteryType.CapacityCurrentCurve1.Select(b => b.Value1.ToInvString()).ToList()));
            battery.AddParameter(SimDict.pn_batt_DODmax, (1.0 - battSys.SocMin.Value).ToInvString());
            battery.AddParameter(SimDict.pn_batt_Ri, batteryType.InternalResistance.ToInvString());
            battery.AddParameter(SimDict.pn_batt_Selbstentladung, batteryType.Selfdischarge.ToInvString());

            List<double> cyclesAt = new List<double>();
            if (batteryType.ConstructionId == BatterieDb2Calc.ConstructionIdGeschlossen)
            {
                cyclesAt.Add(batteryType.LifeCycles * 3.6);
                cyclesAt.Add(batteryType.LifeCycles * 1.68);
                cyclesAt.Add(batteryType.LifeCycles);
                cyclesAt.Add(batteryType.LifeCycles * 0.6);
            }
            else
            {
                cyclesAt.Add(batteryType.LifeCycles * 2.2);
                cyclesAt.Add(batteryType.LifeCycles);
                cyclesAt.Add(batteryType.LifeCycles * 0.59);
                cyclesAt.Add(batteryType.LifeCycles * 0.4);
            }
            battery.AddParameter(SimDict.pn_batt_ZyklenAnzahl,
                JoinValues(cyclesAt.Select(c => c.ToInvString()).ToList()));

            battery.AddParameter(SimDict.pn_batt_ZyklenDOD, "0.4;0.5;0.7;0.9");
            battery.AddParameter(SimDict.pn_batt_BauartId, batteryType.ConstructionId.ToString());
            battery.AddParameter(SimDict.pn_batt_AnzahlZellenParallel, battSys.NumberOfBatteriesParallel.Value.ToInvString());
            battery.AddParameter(SimDict.pn_batt_AnzahlZellenSeriell, battSys.NumberOfBatteryCellsInSeries.ToInvString());

            plant.ComponentInterfaces.Add(battery);
            return battery;
        }

        /// <summary>
        /// Creates the battery system controller. The efficiency points become two parallel lists,
        /// keys as power ratio and values as AC/DC efficiency, in the enumeration order of
        /// EfficiencyPoints. Charge-phase durations are given in hours and written in seconds, so
        /// 1.5 becomes 5400.
        /// </summary>
        protected Component AddBatterySystem(BatterySystemModel model)
        {
            Component batterySystem = new Component(SimDict.Batteriesystemsteuerung[0], SimDict.Batteriesystemsteuerung[1],
                SimDict.Batteriesystemsteuerung[2]);

            batterySystem.AddParameter(SimDict.pn_battSys_PzuPnenn_x,
                JoinValues(model.EfficiencyPoints.Select(p => p.Key.ToInvString()).ToList()));
            batterySystem.AddParameter(SimDict.pn_battSys_EtaACDC_y,
                JoinValues(model.EfficiencyPoints.Select(p => p.Value.ToInvString()).ToList()));

            batterySystem.AddParameter(SimDict.pn_battSys_P_Nenn, model.NominalPower.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_P_entmax, model.MaxDischarge.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_P_ladmax, model.MaxCharge.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_SocMin, model.SocMin.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_SOCBoostStart, model.SocBoostStart.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_SOCBoostEnd, model.SocBoostEnd.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_SOCFloatStart, model.SocFloatStart.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_SOCFullEnd, model.SocFullEnd.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_SOCEqualEnd, model.SocEqualEnd.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_ZyklusFull, model.CycleFull.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_ZyklusEqual, model.CycleEqualisation.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_TLadeBoost, (model.BoostDuration.Value * 3600.0).ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_TLadeFull, (model.DurationFull.Value * 3600.0).ToInvString());
            batterySystem.AddParameter(SimDict.pn_battSys_TLadeEqual, (model.DurationEqualisation.Value * 3600.0).ToInvString());
            batterySystem.AddParameter(SimDict.pn_batt_AnzahlBatterienParallel, model.NumberOfBatteriesParallel.Value.ToInvString());
            batterySystem.AddParameter(SimDict.pn_batt_AnzahlBatterienSeriell, model.NumberOfBatteryCellsInSeries.ToInvString());

            plant.ComponentInterfaces.Add(batterySystem);
            return batterySystem;
        }

        /// <summary>
        /// Creates the feed-in limiter. Its limit is total generator power times 1000 times the
        /// percentage factor when percentage curtailment is on (otherwise times 1), rounded to a
        /// whole number. For example, 9.8 with factor 0.7 gives 6860.
        /// </summary>
        protected Component AddEinspeiseAbregler()
        {
            Component einspeiseAbregler = new Component(SimDict.EinspeiseAbregler[0], SimDict.EinspeiseAbregler[1],
                SimDict.EinspeiseAbregler[2]);
            double abregelungsfaktor = ModelClass.Instance.ACNetz.IstProzentualeAbregelung
                ? ModelClass.Instance.ACNetz.ProzentualeAbregelung.Value
                : 1.0;
            double maxLeistung = ModelClass.Instance.PVModule.GesamtGeneratorleistung * 1000.0 * abregelungsfaktor;
            einspeiseAbregler.AddParameter(SimDict.pn_EinspeiseAbregler_MaxLeistung, maxLeistung.Round(0).ToInvString());
            plant.ComponentInterfaces.Add(einspeiseAbregler);
            return einspeiseAbregler;
        }

        /// <summary>
        /// Creates a consumer from its load list. GetReihe builds the time series from the list
        /// length, so the number of values must divide SimTimes.EinJahr exactly or GetReihe throws;
        /// an empty list throws as well.
        /// </summary>
        protected Component AddVerbraucher(string verbraucherNr, VerbrauchGruppe Verbrauch)
        {
            Component verbraucher = new Component(SimDict.Verbraucher[0] + verbraucherNr, SimDict.Verbraucher[1],
                SimDict.Verbraucher[2]);

            Verbrauchsliste lastSumme = Verbrauch.LastSummeW;
            List<string> werte = new List<string>(lastSumme.Count);
            foreach (double last in lastSumme)
            {
                werte.Add(last.ToInvString());
            }
            string verbrauchString = JoinValues(werte);

            verbraucher.AddParameter(SimDict.pn_ZeitReihe, GetReihe(lastSumme.Count));
            verbraucher.AddParameter(SimDict.pn_VerbrauchVerbraucher, verbrauchString);
            Plant.ComponentInterfaces.Add(verbraucher);
            return verbraucher;
        }

        /// <summary>
        /// Joins values by prefixing every item with valueSeparator and then removing the first
        /// character. It needs at least one value, because with an empty list Remove(0, 1) throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        private string JoinValues(List<string> values)
        {
            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < values.Count; i++)
            {
                sb.Append(valueSeparator + values[i]);
            }
            sb.Remove(0, 1);
            return sb.ToString();
        }

        /// <summary>
        /// Adds a line part to the main distributor for this wiring and a sub-distributor behind
        /// it. Voltage flows from the line to the sub-distributor, and current flows back; this is
        /// the same wiring as ConnectGesamtVerteilerVerschaltungVerteiler.
        /// </summary>
        protected Component AddVerschaltungverteiler(Component gesamtverteiler, int verschaltungNr)
        {
            Component verschaltungverteiler = new Component(SimDict.Verschaltungverteiler[0] + verschaltungNr,
                SimDict.Verschaltungverteiler[1], SimDict.Verschaltungverteiler[2]);
            Part leitung = gesamtverteiler.AddPart(SimDict.Leitung[0] + verschaltungNr, SimDict.Leitung[1]);

            plant.AddConnection(gesamtverteiler.Name, verschaltungverteiler.Name, leitung.Name + SimDict.port_part_OutU, SimDict.port_InU0);
            plant.AddConnection(gesamtverteiler.Name, verschaltungverteiler.Name, leitung.Name + SimDict.port_part_InI, SimDict.port_OutI0);

            plant.ComponentInterfaces.Add(verschaltungverteiler);
            return verschaltungverteiler;
        }

        /// <summary>
        /// Creates the weather source. A header Strahlungsgenerator of 0 gets the grid from
        /// GetReihe(SimTimes.StundenImJahr); any other value gets the half-hour-shifted series from
        /// GetHalbeStundeReihe. Irradiance and temperature lists are written as passed, without a
        /// length check.
        /// </summary>
        private Component AddMeteo(List<string> valuesRadiation, List<string> valuesTemperature, int strahlungsgenerator)
        {
            Component meteo = new Component(SimDict.MeteoName[0], SimDict.MeteoName[1], SimDict.MeteoName[2]);
            if (strahlungsgenerator == 0)
            {
                meteo.AddParameter(SimDict.pn_ZeitReihe, GetReihe(SimTimes.StundenImJahr));
            }
            else
            {
                meteo.AddParameter(SimDict.pn_ZeitReihe, GetHalbeStundeReihe());
            }
            meteo.AddParameter(SimDict.pn_Einstrahlung, JoinValues(valuesRadiation));
            meteo.AddParameter(SimDict.pn_Temperatur, JoinValues(valuesTemperature));
            plant.ComponentInterfaces.Add(meteo);
            return meteo;
        }

        /// <summary>
        /// Reads the weather file and sets up the horizontal radiation chain: the weather source,
        /// the sun position from the header's latitude, longitude and time zone, and horizontal
        /// radiation with the given spectral loss string. It stores the fan-out connections that
        /// the later inclined-radiation, inverter and PV generator steps extend. Irradiance is
        /// rounded to two digits, and temperatures are converted with ToSIValue from Celsius and
        /// rounded.
        /// </summary>
        protected double AddMeteoComponentsHorizontal(string meteoFile, string verluste)
        {
            WbvFile wbvFile = WbvFileReader.GetFileContent(meteoFile);
            double breitenGrad = wbvFile.Header.Lat.ToSIValue(Unit.Grad);
            double laengenGrad = wbvFile.Header.Lon.ToSIValue(Unit.Grad);
            double zeitZone = wbvFile.Header.TZone;
            int strahlungsgenerator = wbvFile.Header.Strahlungsgenerator;

            List<string> einstrahlung = wbvFile.Content.TimeSteps.Select(t => t.G.Round(2).ToInvString()).ToList();
            List<string> temperatur = wbvFile.Content.TimeSteps.Select(t => t.T.ToSIValue(Unit.Celsius).Round(2).ToInvString()).ToList();

            Meteo = AddMeteo(einstrahlung, temperatur, strahlungsgenerator);
            SunCoordinates = AddSonnenstand(breitenGrad, laengenGrad, zeitZone);
            RadiationHorizontal = AddEHorizontal(verluste);

            ConnectionMeteoEinstrahlung = plant.AddConnection(Meteo.Name, RadiationHorizontal.Name, SimDict.port_EOut, SimDict.port_Ein);
            SetTemperaturConnection(Meteo.Name, SimDict.port_Tout);

            ConnectionMeteoSunCoordinatesHeight = plant.AddConnection(SunCoordinates.Name, RadiationHorizontal.Name, SimDict.port_hSonneOut, SimDict.port_hSonneIn);
            ConnectionMeteoSunCoordinatesAzimuth = plant.AddConnection(SunCoordinates.Name, RadiationHorizontal.Name, SimDict.port_azimutSonneOut, SimDict.port_azimutSonneIn);
            ConnectionMeteoSunCoordinatesExtraterr = plant.AddConnection(SunCoordinates.Name, RadiationHorizontal.Name, SimDict.port_EextratOut, SimDict.port_EextratIn);
            ConnectionRadiationDiffus = plant.AddConnection(RadiationHorizontal.Name, SimDict.port_EdiffusOut);
            ConnectionRadiationDirekt = plant.AddConnection(RadiationHorizontal.Name, SimDict.port_EdirektOut);

            // Returns the first time step's temperature with the same conversion, suitable for the
            // initialTemperature parameter of the reference-module methods. A weather file with no
            // time steps makes this index throw.
            return wbvFile.Content.TimeSteps[0].T.ToSIValue(Unit.Celsius);
        }

        /// <summary>
        /// Builds the inclined radiation chain for one module field: tracking geometry, tilted
        /// irradiance, shading, then reflection. It returns the reflection component, whose outputs
        /// feed the reference module. This overload uses the field's own angles and no diffuse-only
        /// shading.
        /// </summary>
        protected Component AddMeteoComponentsInclined(string modelFeldNr, ModuleArea modulFeld)
        {
            Component nachfuehrung = AddNachfuehrung(modelFeldNr, modulFeld);
            Component eGeneigt = AddEGeneigt(modelFeldNr, modulFeld.Simulationsparameter);
            Component verschattung = AddVerschattung(modelFeldNr, modulFeld, 0.0);
            Component reflektion = AddReflektion(modelFeldNr, modulFeld);

            ConnectInclinedComponents(nachfuehrung, eGeneigt, verschattung, reflektion);
            return reflektion;
        }

        /// <summary>
        /// Same chain, with an explicit tilt and azimuth in degrees that go into both the tracking
        /// component and a horizon-shading component.
        /// </summary>
        protected Component AddMeteoComponentsInclined(string modelFeldNr, ModuleArea modulFeld,
            double aufstellWinkelGrad, double ausrichtungsWinkelGrad)
        {
            Component nachfuehrung = AddNachfuehrung(modelFeldNr, aufstellWinkelGrad, ausrichtungsWinkelGrad);
            Component eGeneigt = AddEGeneigt(modelFeldNr, modulFeld.Simulationsparameter);
            Component verschattung = AddVerschattung(modelFeldNr, modulFeld, aufstellWinkelGrad, ausrichtungsWinkelGrad, 0.0);
            Component reflektion = AddReflektion(modelFeldNr, modulFeld);

            ConnectInclinedComponents(nachfuehrung, eGeneigt, verschattung, reflektion);
            return reflektion;
        }

        /// <summary>
        /// Same chain as the first overload, plus energy-balance wiring. The gross tilted and
        /// shaded irradiance, the reflection's net irradiance, and the measured and horizontal
        /// irradiance all go into the field's weather zone. The reflection connection is kept in
        /// ConnectionKollektorRadiationRefModul for AddRefModulWithRadiation to extend, and
        /// minDifShadow is passed on to AddVerschattung.
        /// </summary>
        protected Component AddMeteoComponentsInclined(string modelFeldNr, ModuleArea modulFeld,
            Component eBilanz, Part eBilanzMeteo, double minDifShadow)
        {
            Component nachfuehrung = AddNachfuehrung(modelFeldNr, modulFeld);
            Component eGeneigt = AddEGeneigt(modelFeldNr, modulFeld.Simulationsparameter);
            Component verschattung = AddVerschattung(modelFeldNr, modulFeld, minDifShadow);
            Component reflektion = AddReflektion(modelFeldNr, modulFeld);

            ConnectInclinedComponents(nachfuehrung, eGeneigt, verschattung, reflektion);

            plant.AddConnection(eGeneigt.Name, eBilanz.Name, SimDict.port_EBruttoOut,
                eBilanzMeteo.Name + SimDict.port_part_ModulEinstrahlungIn);
            plant.AddConnection(verschattung.Name, eBilanz.Name, SimDict.port_EBruttoOut,
                eBilanzMeteo.Name + SimDict.port_part_VerschattungEinstrahlungIn);
            ConnectionKollektorRadiationRefModul = plant.AddConnection(reflektion.Name, eBilanz.Name, SimDict.port_ENettoOut,
                eBilanzMeteo.Name + SimDict.port_part_ReflexionEinstrahlungIn);
            ConnectionMeteoEinstrahlung.AddPort(eBilanz.Name, eBilanzMeteo.Name + SimDict.port_part_MeteoEinstrahlungIn);

            // The horizontal irradiance connection is created for the first field and extended for
            // each further one.
            if (ConnectionHorizontalEnergiebilanz == null)
                ConnectionHorizontalEnergiebilanz = plant.AddConnection(RadiationHorizontal.Name, eBilanz.Name, SimDict.port_EOut,
                    eBilanzMeteo.Name + SimDict.port_part_HorizontalEinstrahlungIn);
            else
                ConnectionHorizontalEnergiebilanz.AddPort(eBilanz.Name, eBilanzMeteo.Name + SimDict.port_part_HorizontalEinstrahlungIn);

            return reflektion;
        }

        /// <summary>
        /// Wires the chain internally and hooks it to the shared sun and radiation connections.
        /// These fields are set by AddMeteoComponentsHorizontal, which must have run first or
        /// AddPort is called on null.
        /// </summary>
        private void ConnectInclinedComponents(Component nachfuehrung, Component eGeneigt,
            Component verschattung, Component reflektion)
        {
            plant.AddConnection(eGeneigt.Name, verschattung.Name, SimDict.port_EIsotropOut, SimDict.port_EIsotropIn);
            plant.AddConnection(eGeneigt.Name, verschattung.Name, SimDict.port_EAnIsotropOut, SimDict.port_EAnIsotropIn);
            plant.AddConnection(eGeneigt.Name, reflektion.Name, SimDict.port_cosEinfalsWKollektorOut, SimDict.port_cosEinfalsWKollektorIn);
            plant.AddConnection(verschattung.Name, reflektion.Name, SimDict.port_EIsotropOut, SimDict.port_EIsotropIn);
            plant.AddConnection(verschattung.Name, reflektion.Name, SimDict.port_EAnIsotropOut, SimDict.port_EAnIsotropIn);
            plant.AddConnection(nachfuehrung.Name, eGeneigt.Name, SimDict.port_aufstellWKollektorOut, SimDict.port_aufstellWKollektorIn);
            plant.AddConnection(nachfuehrung.Name, eGeneigt.Name, SimDict.port_azimutKollektorOut, SimDict.port_azimutKollektorIn);

            ConnectionMeteoSunCoordinatesHeight.AddPort(nachfuehrung.Name, SimDict.port_hSonneIn);
            ConnectionMeteoSunCoordinatesAzimuth.AddPort(nachfuehrung.Name, SimDict.port_azimutSonneIn);
            ConnectionMeteoSunCoordinatesHeight.AddPort(eGeneigt.Name, SimDict.port_hSonneIn);
            ConnectionMeteoSunCoordinatesAzimuth.AddPort(eGeneigt.Name, SimDict.port_azimutSonneIn);
            ConnectionMeteoSunCoordinatesExtraterr.AddPort(eGeneigt.Name, SimDict.port_EextratIn);
            ConnectionRadiationDiffus.AddPort(eGeneigt.Name, SimDict.port_EdiffusHorizontalIn);
            ConnectionRadiationDirekt.AddPort(eGeneigt.Name, SimDict.port_EdirektHorizontalIn);
        }

        private Component AddNachfuehrung(string modelFeldNr, ModuleArea modulFeld)
        {
            return AddNachfuehrung(modelFeldNr, modulFeld.UsedModulneigung, modulFeld.UsedModulausrichtung);
        }

        /// <summary>
        /// Uses tracking type '0' with a fixed tilt and azimuth, both converted from degrees with
        /// ToSIValue.
        /// </summary>
        private Component AddNachfuehrung(string modelFeldNr, double aufstellWinkelGrad, double ausrichtungsWinkelGrad)
        {
            Component nachfuehrung = new Component(SimDict.Nachfuehrung[0] + modelFeldNr, SimDict.Nachfuehrung[1],
                SimDict.Nachfuehrung[2]);
            nachfuehrung.AddParameter(SimDict.pn_ArtNachfuehrung, "0");

            double aufstellwinkel = aufstellWinkelGrad.ToSIValue(Unit.Grad);
            nachfuehrung.AddParameter(SimDict.pn_Aufstellwinkel, aufstellwinkel.ToInvString());

            double ausrichtung = ausrichtungsWinkelGrad.ToSIValue(Unit.Grad);
            nachfuehrung.AddParameter(SimDict.pn_Ausrichtung, ausrichtung.ToInvString());

            plant.ComponentInterfaces.Add(nachfuehrung);
            return nachfuehrung;
        }

        private Component AddEHorizontal(string verluste)
        {
            Component eHorizontal = new Component(SimDict.EHorizontal[0], SimDict.EHorizontal[1], SimDict.EHorizontal[2]);
            eHorizontal.AddParameter(SimDict.pn_VerlusteSpektrumsAbweichung, verluste);
            plant.ComponentInterfaces.Add(eHorizontal);
            return eHorizontal;
        }

        /// <summary>
        /// Writes monthly albedo values; when only an annual value exists, it is repeated twelve
        /// times.
        /// </summary>
        private Component AddEGeneigt(string modelFeldNr, VerlustePVModul verluste)
        {
            Component eGeneigt = new Component(SimDict.EGeneigt[0] + modelFeldNr, SimDict.EGeneigt[1], SimDict.EGeneigt[2]);

            double[] albedo = verluste.HatAlbedoMonatswerte
                ? verluste.AlbedoMonatswerte
                : Enumerable.Repeat(verluste.AlbedoJahreswert.Value, 12).ToArray();
            eGeneigt.AddParameter(SimDict.pn_Albedo, JoinValues(albedo.Select(a => a.ToInvString()).ToList()));

            plant.ComponentInterfaces.Add(eGeneigt);
            return eGeneigt;
        }

        /// <summary>
        /// Builds the radiation chain and reference module for a field and wires net and isotropic
        /// irradiance into it, without energy-balance links. minDifShadow is not passed on here.
        /// </summary>
        protected void AddRefModulWithRadiation(Component pvGen, int modulFeldNr, ModuleArea modulFeld,
            bool forKennlinie, double initialTemperature, double minDifShadow)
        {
            Component reflektion = AddMeteoComponentsInclined(modulFeldNr.ToInvString(), modulFeld);
            Part refModul = AddPVRefModul(pvGen, modulFeldNr.ToInvString(), modulFeld, forKennlinie, initialTemperature);
            ConnectRadiationAndRefModul(reflektion, pvGen, refModul);
        }

        /// <summary>
        /// Energy-balance variant. The reflection connection that AddMeteoComponentsInclined stored
        /// just before gets the reference module's irradiance input as an extra sink, and a new
        /// connection feeds the module's diffuse input.
        /// </summary>
        protected void AddRefModulWithRadiation(Component pvGen, int modulFeldNr, ModuleArea modulFeld,
            Component eBilanz, Part eBilanzMeteo, bool forKennlinie, double initialTemperature, double minDifShadow)
        {
            Component reflektion = AddMeteoComponentsInclined(modulFeldNr.ToInvString(), modulFeld, eBilanz, eBilanzMeteo, minDifShadow);
            Part refModul = AddPVRefModul(pvGen, modulFeldNr.ToInvString(), modulFeld, forKennlinie, initialTemperature);

            ConnectionKollektorRadiationRefModul.AddPort(pvGen.Name, refModul.Name + SimDict.port_part_G);
            ConnectionKollektorRadiationDiffusRefModul = plant.AddConnection(reflektion.Name, pvGen.Name,
                SimDict.port_einstrahlungIsotropOut, refModul.Name + SimDict.port_part_einstrahlungDiffusIn);
        }

        private Component AddReflektion(string modelFeldNr, ModuleArea modulFeld)
        {
            Component reflektion = new Component(SimDict.Reflektion[0] + modelFeldNr, SimDict.Reflektion[1], SimDict.Reflektion[2]);
            reflektion.AddParameter(SimDict.pn_WinkelK, modulFeld.Modul.IAM.ToInvString());
            plant.ComponentInterfaces.Add(reflektion);
            return reflektion;
        }

        private Component AddSonnenstand(double breitenGrad, double laengenGrad, double zeitZone)
        {
            Component sonnenstand = new Component(SimDict.SonnenStand[0], SimDict.SonnenStand[1], SimDict.SonnenStand[2]);
            sonnenstand.AddParameter(SimDict.pn_BreitenGrad, breitenGrad.ToInvString());
            sonnenstand.AddParameter(SimDict.pn_LaengenGrad, laengenGrad.ToInvString());
            sonnenstand.AddParameter(SimDict.pn_ZeitZone, zeitZone.ToInvString());
            plant.ComponentInterfaces.Add(sonnenstand);
            return sonnenstand;
        }

        /// <summary>
        /// Replaces ConnectionMeteoTemp with a new connection from the given port; sinks added to
        /// the earlier connection stay there.
        /// </summary>
        private void SetTemperaturConnection(string componentName, string port)
        {
            ConnectionMeteoTemp = plant.AddConnection(componentName, port);
        }

        /// <summary>
        /// Supports two shading models. Horizon shading adds a zero point for the hemisphere, turns
        /// the horizon into a sorted angle-to-elevation list, writes it as two parallel lists, and
        /// adds the field angles and sun inputs. Percentage shading uses minDifShadow as a
        /// diffuse-only fraction when it is positive; otherwise it uses the user percentage, so 5
        /// gives 0.05. Horizon mode ignores minDifShadow.
        /// </summary>
        private Component AddVerschattung(string modelFeldNr, ModuleArea modulFeld,
            double aufstellWinkelGrad, double ausrichtungsWinkelGrad, double minDifShadow)
        {
            Component verschattung;
            if (modulFeld.Verschattung.IsHorizontVerschattung)
            {
                modulFeld.Verschattung.AddZeroPoint(ModelClass.Instance.Meteo.GeometricData.IsNordHalbkugel);
                verschattung = new Component(SimDict.VerschattungHorizont[0] + modelFeldNr, SimDict.VerschattungHorizont[1],
                    SimDict.VerschattungHorizont[2]);

                SortedList<double, double> horizont = new HorizontBerechnung().HorizonForCalculation(modulFeld.Verschattung.HorizonPoints);
                verschattung.AddParameter(SimDict.pn_HorizontWinkel, JoinValues(horizont.Keys.Select(k => k.ToInvString()).ToList()));
                verschattung.AddParameter(SimDict.pn_HoehenWinkel, JoinValues(horizont.Values.Select(v => v.ToInvString()).ToList()));

                double ausrichtung = ausrichtungsWinkelGrad.ToSIValue(Unit.Grad);
                verschattung.AddParameter(SimDict.pn_Ausrichtung, ausrichtung.ToInvString());
                double aufstellwinkel = aufstellWinkelGrad.ToSIValue(Unit.Grad);
                verschattung.AddParameter(SimDict.pn_Aufstellwinkel, aufstellwinkel.ToInvString());

                ConnectionMeteoSunCoordinatesHeight.AddPort(verschattung.Name, SimDict.port_hSonneIn);
                ConnectionMeteoSunCoordinatesAzimuth.AddPort(verschattung.Name, SimDict.port_azimutSonneIn);
            }
            else
            {
                bool diffuseOnly = minDifShadow > 0.0;
                double verschattungProzent = diffuseOnly
                    ? minDifShadow
                    : modulFeld.Verschattung.ProzentualeVerschattung.Value * 0.01;
                verschattung = new Component(SimDict.Verschattung[0] + modelFeldNr, SimDict.Verschattung[1],
                    SimDict.Verschattung[2]);
                verschattung.AddParameter(SimDict.pn_VerschattungProzent, verschattungProzent.ToInvString());
                // The flag uses bool.ToString, so it is written as True or False rather than
                // through ToInvString.
                verschattung.AddParameter(SimDict.pn_VerschattungsDiffuseOnly, diffuseOnly.ToString());
            }
            plant.ComponentInterfaces.Add(verschattung);
            return verschattung;
        }

        private Component AddVerschattung(string modelFeldNr, ModuleArea modulFeld, double minDifShadow)
        {
            return AddVerschattung(modelFeldNr, modulFeld, modulFeld.UsedModulneigung, modulFeld.UsedModulausrichtung, minDifShadow);
        }

        /// <summary>
        /// Constant irradiance source. One connection feeds the same value into both the reference
        /// module's total and diffuse irradiance inputs.
        /// </summary>
        protected Component AddEinstrahlungsComponent(double einstrahlung, Component pvGen, Part pvRefModul)
        {
            Component konstante = new Component(SimDict.KonstanteG[0], SimDict.KonstanteG[1], SimDict.KonstanteG[2]);
            Parameter wert = new Parameter(SimDict.pn_Wert, einstrahlung.ToInvString());
            konstante.ParameterInterfaces.Add(wert);
            plant.ComponentInterfaces.Add(konstante);

            Connection connection = plant.AddConnection(konstante.Name, pvGen.Name, SimDict.port_WertOut,
                pvRefModul.Name + SimDict.port_part_G);
            connection.AddPort(pvGen.Name, pvRefModul.Name + SimDict.port_part_einstrahlungDiffusIn);
            return konstante;
        }

        /// <summary>
        /// Constant temperature source converted from Celsius. It takes over ConnectionMeteoTemp,
        /// so a PV generator added afterwards reads this constant.
        /// </summary>
        protected Component AddTemperatureComponent(double temperatur)
        {
            double temperaturSI = temperatur.ToSIValue(Unit.Celsius);
            Component konstante = new Component(SimDict.KonstanteT[0], SimDict.KonstanteT[1], SimDict.KonstanteT[2]);
            Parameter wert = new Parameter(SimDict.pn_Wert, temperaturSI.ToInvString());
            SetTemperaturConnection(konstante.Name, SimDict.port_WertOut);
            konstante.ParameterInterfaces.Add(wert);
            plant.ComponentInterfaces.Add(konstante);
            return konstante;
        }

        /// <summary>
        /// Creates the PV generator that holds reference modules, PV fields and modules as parts.
        /// Its ambient-temperature input is added to ConnectionMeteoTemp, which must already exist.
        /// </summary>
        protected Component AddPVGenerator()
        {
            Component pvGen = new Component(SimDict.PVGenerator[0], SimDict.PVGenerator[1], SimDict.PVGenerator[2]);
            ConnectionMeteoTemp.AddPort(pvGen.Name, SimDict.port_InTumgebung);
            plant.ComponentInterfaces.Add(pvGen);
            return pvGen;
        }

        /// <summary>
        /// Returns true unless the standard part-load model is used and a 2D model is possible:
        /// (true, true) gives false, and every other pair gives true.
        /// </summary>
        public static bool IsPVSOLModel(bool isStandardTeillast, bool is2DPossible)
        {
            return !isStandardTeillast || !is2DPossible;
        }

        /// <summary>
        /// Adds the reference-module part that describes a field's module type. Without the
        /// standard part-load option, the RefPVModul model is used with a cell count of -1 and one
        /// string. With it, the calculator derives the string layout, and the RefPVModul2D model is
        /// chosen when a 2D model is possible.
        /// </summary>
        protected Part AddPVRefModul(Component PVGen, string modelFeldNr, ModuleArea modulFeld,
            bool forKennlinie, double initialTemperature)
        {
            var modul = modulFeld.Modul;
            bool standardTeillast = true;
            bool isPVSOLModel = true;
            int nrOfCellsPerString = -1;
            int nrOfStrings = 1;

            // A missing StandardPartLoadOperation counts as true.
            if (modul.StandardPartLoadOperation.HasValue)
            {
                standardTeillast = modul.StandardPartLoadOperation.Value;
            }

            if (standardTeillast)
            {
                // Cells per string are first computed from open-circuit voltage, then matched to
                // the real cell count, and the number of strings follows from both.
                QuareTix.PV.Calculation.PVModuleCalculator calculator = new QuareTix.PV.Calculation.PVModuleCalculator(modul);
                Dictionary<string, string> parameter = new Dictionary<string, string>();
                isPVSOLModel = IsPVSOLModel(standardTeillast, calculator.Is2DModelPossible(modul.CellCount.Value));

                int calculatedCells = calculator.GetCalculatedNrOfCellsPerString(modul.OpenCircuitVoltage.Value);
                nrOfCellsPerString = calculator.GetNrOfCellsPerString(calculatedCells, modul.CellCount.Value);
                nrOfStrings = calculator.GetNrOfStrings(nrOfCellsPerString, modul.CellCount.Value);

                if (isPVSOLModel)
                {
                    calculator.BerechnePVSOLParameter(ref parameter);
                }
                else
                {
                    // The 2D model gets temperature coefficients relative to the STC values:
                    // coefficient divided by open-circuit voltage divided by 1000, e.g. -120 / 40
                    // / 1000 = -0.003.
                    double relVoltageCoefficient = modul.VoltageCoefficient.Value / modul.OpenCircuitVoltage.Value / 1000.0;
                    double relCurrentCoefficient = modul.CurrentCoefficient.Value / modul.ShortCircuitCurrent.Value / 1000.0;
                    calculator.Berechne2DParameter(ref parameter, relVoltageCoefficient, relCurrentCoefficient, modul.CellCount.Value);
                }
            }

            // The part type decides which parameter block follows further down: RefPVModul gets
            // the second-irradiance-point values, and RefPVModul2D gets the 2D coefficients and
            // the number of strings.
            Part refModul = isPVSOLModel
                ? new Part(SimDict.RefPVModul[0] + modelFeldNr, SimDict.RefPVModul[1])
                : new Part(SimDict.RefPVModul2D[0] + modelFeldNr, SimDict.RefPVModul2D[1]);

            refModul.AddParameter(SimDict.pn_ID, modulFeld.ModulfeldId.ToString());
            refModul.AddParameter(SimDict.pn_I0_STC, modul.ShortCircuitCurrent.ToInvString());
            refModul.AddParameter(SimDict.pn_U0_STC, modul.OpenCircuitVoltage.ToInvString());
            refModul.AddParameter(SimDict.pn_Impp_STC, modul.MPP_Current.ToInvString());
            refModul.AddParameter(SimDict.pn_Umpp_STC, modul.MPP_Voltage.ToInvString());
            refModul.AddParameter(SimDict.pn_Area, modul.Flaeche().ToInvString());
            refModul.AddParameter(SimDict.pn_NoOfDiodes, modul.DiodeCount.Value.ToInvString());
            refModul.AddParameter(SimDict.pn_CellTypeID,
                QuareTix.PV.Calculation.PVModuleCalculator.GetIdForCellTypeGuid(modul.PV_CellTypeID).ToInvString());
            // Cell orientation is written as 1 when StandardCellConnection is set, else 0.
            refModul.AddParameter(SimDict.pn_StringOrientation, modul.StandardCellConnection.Value ? "1" : "0");
            refModul.AddParameter(SimDict.pn_NrOfCells, nrOfCellsPerString.ToInvString());

            if (isPVSOLModel)
            {
                refModul.AddParameter(SimDict.pn_G_TL, modul.G2.ToInvString());
                refModul.AddParameter(SimDict.pn_I0_TL, modul.Isc2.ToInvString());
                refModul.AddParameter(SimDict.pn_U0_TL, modul.Uoc2.ToInvString());
                refModul.AddParameter(SimDict.pn_Umpp_TL, modul.Umpp2.ToInvString());
                refModul.AddParameter(SimDict.pn_Impp_TL, modul.Impp2.ToInvString());
            }
            else
            {
                refModul.AddParameter(SimDict.pn_2D_E_gap, modul.Egap.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_C1, modul.C1.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_C2, modul.C2.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_M1, modul.M1.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_M2, modul.M2.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_CS1, modul.CS1.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_CS2, modul.CS2.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_Rs, modul.Rs.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_Rp, modul.Rp.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_Iph, modul.Iph.ToInvString());
                refModul.AddParameter(SimDict.pn_2D_NrOfStrings, nrOfStrings.ToInvString());
            }

            // Missing current or voltage coefficients count as 0 before conversion.
            double currentCoefficient = modul.CurrentCoefficient ?? 0.0;
            refModul.AddParameter(SimDict.pn_dI_dT, currentCoefficient.ToSIValue(Unit.Stromkoeffizient).ToInvString());
            double voltageCoefficient = modul.VoltageCoefficient ?? 0.0;
            refModul.AddParameter(SimDict.pn_dU_dT, voltageCoefficient.ToSIValue(Unit.Spannungskoeffizient_).ToInvString());
            refModul.AddParameter(SimDict.pn_dEta_dT, modul.OutputpowerCoefficient.ToInvString());
            refModul.AddParameter(SimDict.pn_einbau, modulFeld.UsedEinbausituation.ToInvString());
            refModul.AddParameter(SimDict.pn_Herstellerabweichung, "0");

            // When forKennlinie is set, temperature calculation is off and soiling, diode and
            // manufacturer losses are zero. Otherwise, soiling is written as monthly values (a
            // single annual value repeated twelve times), and diode losses are zero when
            // SimulateWithoutShadow is set.
            if (!forKennlinie)
            {
                refModul.AddParameter(SimDict.pn_CalculateTemperature, true.ToInvString());

                double[] verschmutzung = modulFeld.Simulationsparameter.HatVerschmutzungsMonatswerte
                    ? modulFeld.Simulationsparameter.VerschmutzungMonatswerte
                    : Enumerable.Repeat(modulFeld.Simulationsparameter.VerschmutzungJahreswert.Value, 12).ToArray();
                refModul.AddParameter(SimDict.pn_Ver_Verschmutzung, JoinValues(verschmutzung.Select(v => v.ToInvString()).ToList()));

                refModul.AddParameter(SimDict.pn_Ver_Dioden, SimulateWithoutShadow
                    ? "0"
                    : modulFeld.Simulationsparameter.VerlusteInDioden.Value.ToInvString());
                refModul.AddParameter(SimDict.pn_Ver_Herstellerangaben, modulFeld.Simulationsparameter.MismatchHersteller.Value.ToInvString());
            }
            else
            {
                refModul.AddParameter(SimDict.pn_CalculateTemperature, false.ToInvString());
                refModul.AddParameter(SimDict.pn_Ver_Herstellerangaben, "0");
                refModul.AddParameter(SimDict.pn_Ver_Dioden, "0");
                refModul.AddParameter(SimDict.pn_Ver_Verschmutzung, "0");
            }

            PVGen.PartInterfaces.Add(refModul);
            return refModul;
        }

        /// <summary>
        /// Adds the PV field part for one MPP input, named PVFeld[0] plus the wiring, inverter type
        /// and tracker numbers, with its string count and optimizer info. String resistance comes
        /// from cable entry kabelIndex (mapped through ShadingEntity in 3D direct-shading mode) at
        /// tracker position mppNr - freeMpps, or is zero in total-loss mode.
        /// </summary>
        protected Part AddPvFeld(Component pvGen, int verschaltungNr, int wechselrichterTypNr, int mppNr, int freeMpps,
            int straenge, CableModel kabelData, ACNetzModel acNetz, int kabelIndex, string leistungsoptimiererInfo)
        {
            string pvFeldName = SimDict.PVFeld[0] + verschaltungNr + ":" + wechselrichterTypNr + ":" + mppNr;
            Part pvFeld = new Part(pvFeldName, SimDict.PVFeld[1]);
            pvFeld.AddParameter(SimDict.pn_ID, pvFeldName);
            pvFeld.AddParameter(SimDict.pn_Straenge, straenge.ToInvString());
            pvFeld.AddParameter(SimDict.pn_LeistungsOptimiererInfo, leistungsoptimiererInfo);

            if (acNetz.IsGesamtverlust)
            {
                pvFeld.AddParameter(SimDict.pn_Rstrang, 0.ToInvString());
            }
            else
            {
                if (ModelClass.Instance.SystemData.Has3D && ModelClass.Instance.Visual3DModel.DirektAbschVorhanden)
                {
                    kabelIndex = ShadingEntity.Instance.GetKabelIndexModelClass(kabelIndex);
                }
                double rStrang = kabelData.Kabelliste[kabelIndex].MppKabelListe[mppNr - freeMpps].GetWiderstandStrang();
                pvFeld.AddParameter(SimDict.pn_Rstrang, rStrang.ToInvString());
            }

            pvGen.PartInterfaces.Add(pvFeld);
            return pvFeld;
        }

        /// <summary>
        /// Adds one module part under the PV generator, named from the field, the 1-based string
        /// and module numbers, and the reference id. When direct shading is given, SplitIToC builds
        /// the time, horizontal and vertical series read from indices 0 to 2. Diffuse shading is
        /// always written.
        /// </summary>
        private void AddPvModul(Component pvGen, string pvFeldName, int strangNr, int modulNr, string refModulId,
            List<Abschattungsgrad> dirShadows, double difShadow)
        {
            Part pvModul = new Part(SimDict.PVModul[0] + pvFeldName + ":" + strangNr + ":" + modulNr + ":" + refModulId,
                SimDict.PVModul[1]);
            pvModul.AddParameter(SimDict.pn_Ref, refModulId);
            pvModul.AddParameter(SimDict.pn_PVFeld, pvFeldName);
            pvModul.AddParameter(SimDict.pn_Strang, strangNr.ToInvString());

            if (dirShadows != null && dirShadows.Count > 0)
            {
                List<string> shadingSeries = SplitIToC(dirShadows);
                pvModul.AddParameter(SimDict.pn_ZeitReihe, shadingSeries[0]);
                pvModul.AddParameter(SimDict.pn_AbschattungsgradHorizontal, shadingSeries[1]);
                pvModul.AddParameter(SimDict.pn_AbschattungsgradVertikal, shadingSeries[2]);
            }
            pvModul.AddParameter(SimDict.pn_AbschattungDiffus, difShadow.ToInvString());

            pvGen.PartInterfaces.Add(pvModul);
        }

        protected void AddPvModules(Component PVGen, Part PVFeld, int AnzahlStrings, int AnzahlInReihe, string refModulId)
        {
            AddPvModules(PVGen, PVFeld, AnzahlStrings, AnzahlInReihe, refModulId, null, null, null);
        }

        /// <summary>
        /// Creates AnzahlStrings × AnzahlInReihe modules, numbered from 1. With an MPP mapper, each
        /// module's position is looked up in PVModuleIndices to find its entry in the global
        /// shading lists. Without a mapper, modules get no direct shading and zero diffuse shading.
        /// </summary>
        protected void AddPvModules(Component PVGen, Part PVFeld, int AnzahlStrings, int AnzahlInReihe, string refModulId,
            MPP strings, List<List<Abschattungsgrad>> dirShadows, List<double> difShadows)
        {
            for (int stringNr = 0; stringNr < AnzahlStrings; stringNr++)
            {
                for (int modulNr = 0; modulNr < AnzahlInReihe; modulNr++)
                {
                    double difShadow = 0.0;
                    List<Abschattungsgrad> modulShadows = null;
                    if (strings != null)
                    {
                        // The mapper must list every string and module position the loops visit,
                        // or this index throws.
                        int modulIndex = strings.Strings[stringNr].PVModuleIndices[modulNr];
                        modulShadows = dirShadows == null ? null : dirShadows[modulIndex];
                        difShadow = difShadows == null ? 0.0 : difShadows[modulIndex];
                    }
                    AddPvModul(PVGen, PVFeld.Name, stringNr + 1, modulNr + 1, refModulId, modulShadows, difShadow);
                }
            }
        }

        /// <summary>
        /// Writes the DC cable resistance on the PV field. It is zero in total-loss mode; otherwise
        /// it is the tracker cable's DC resistance times its link factor. The caller already passes
        /// the tracker index minus free inputs.
        /// </summary>
        private void ConnectMPPTrackerModul(int mppNr,
            CableModel kabelDaten, ACNetzModel acNetz, Part pvFeld, int kabelIndex)
        {

            if (acNetz.IsGesamtverlust)
            {
                pvFeld.AddParameter(SimDict.pn_RkabelDC, 0.ToInvString());
            }
            else
            {
                if (ModelClass.Instance.SystemData.Has3D && ModelClass.Instance.Visual3DModel.DirektAbschVorhanden)
                {
                    kabelIndex = ShadingEntity.Instance.GetKabelIndexModelClass(kabelIndex);
                }
                double rKabelDc = kabelDaten.Kabelliste[kabelIndex].MppKabelListe[mppNr].GetWiderstandDc();
                rKabelDc = rKabelDc * kabelDaten.Kabelliste[kabelIndex].MppKabelListe[mppNr].GetVerküpfungsfaktorFürRDC();
                pvFeld.AddParameter(SimDict.pn_RkabelDC, rKabelDc.ToInvString());
            }
        }

        /// <summary>
        /// Constant voltage source; ConnectConstante can feed it into a PV field's tracker input.
        /// </summary>
        protected Component AddKonstante(double wert)
        {
            Component konstante = new Component(SimDict.KonstanteU[0], SimDict.KonstanteU[1], SimDict.KonstanteU[2]);

            konstante.ParameterInterfaces.Add(new Parameter(SimDict.pn_Wert, wert.ToInvString()));
            plant.ComponentInterfaces.Add(konstante);
            return konstante;
        }

        protected Component AddEnergiebilanz()
        {
            Component eBilanz = new Component(SimDict.EnergieBilanz[0], SimDict.EnergieBilanz[1],
                SimDict.EnergieBilanz[2]);
            plant.ComponentInterfaces.Add(eBilanz);
            return eBilanz;
        }

        /// <summary>
        /// Energy-balance zone for one module field's irradiance, numbered by position and
        /// identified by the reference module id.
        /// </summary>
        protected Part AddEBilanzZoneMeteo(Component eBilanz, int modulFeldNr, string refModulId)
        {

            Part bilanzMeteo = new Part(SimDict.EnergieBilanzZoneMeteo[0] + modulFeldNr,
                SimDict.EnergieBilanzZoneMeteo[1]);
            bilanzMeteo.AddParameter(SimDict.pn_ID_Bilanz, refModulId);
            eBilanz.PartInterfaces.Add(bilanzMeteo);
            return bilanzMeteo;

        }

        /// <summary>
        /// Energy-balance zone for one PV field. Its id (wiring:type:tracker) matches the suffix of
        /// the PV field name, and it also carries the reference module id.
        /// </summary>
        protected Part AddEBilanzZonePV(Component eBilanz, int verschaltungNr, int wechselrichterTypNr,
            int mppNr, string refModulID)
        {
            string id = verschaltungNr + ":" + wechselrichterTypNr + ":" + mppNr;
            Part bilanzPV = new Part(SimDict.EnergieBilanzZonePV[0] + id,
                SimDict.EnergieBilanzZonePV[1]);
            bilanzPV.AddParameter(SimDict.pn_ID_Bilanz, id);
            bilanzPV.AddParameter(SimDict.pn_RefModID_Bilanz, refModulID);
            eBilanz.PartInterfaces.Add(bilanzPV);
            return bilanzPV;
        }

        /// <summary>
        /// Energy-balance zone for one inverter type's output, with the id wiring:type.
        /// </summary>
        protected Part AddEBilanzZoneWR(Component eBilanz, int verschaltungNr, int wechselrichterTypNr)
        {
            string currId = verschaltungNr + ":" + wechselrichterTypNr;
            Part bilanzWRAbgang = new Part(SimDict.EnergieBilanzZoneWR[0] + currId,
                SimDict.EnergieBilanzZoneWR[1]);
            bilanzWRAbgang.AddParameter(SimDict.pn_ID_Bilanz, currId);
            eBilanz.PartInterfaces.Add(bilanzWRAbgang);
            return bilanzWRAbgang;
        }

        /// <summary>
        /// For each cluster, numbered from 0, builds the battery, cluster controller and grid
        /// terminal and wires them together. The average SOC is passed with the SOC connections,
        /// and the battery inverter's rated battery input voltage is passed with the battery
        /// voltage connection.
        /// </summary>
        protected void BuildClusterkonfiguration(Component inselnetz,
            ClusterkonfigurationModel clusterkonfiguration, string averageSoc)
        {
            int clusterId = 0;
            foreach (var cluster in clusterkonfiguration.Clusters)
            {
                Component battery = AddBleiBatterieOffGrid(clusterId, cluster, averageSoc);
                Component cl = AddCluster(clusterId, cluster);
                Part anschlussCluster = AddAnschlussCluster(inselnetz, clusterId, cluster);
                ConnectClusterInselnetz(cl, inselnetz, anschlussCluster, averageSoc);

                string initialU = cluster.BattWechselrichter.Parameter.Batt_RatedInputVoltage.ToInvString();
                ConnectBatterieCluster(battery, cl, initialU, averageSoc);

                clusterId++;
            }
        }

        protected void BuildNetz(Component gesamtverteiler, double netzSpannung)
        {
            Component netz = AddNetz(netzSpannung);
            ConnectNetzVerteiler(netz, gesamtverteiler);
        }

        /// <summary>
        /// Self-consumption layout for the public grid. A grid-consumer distributor sits between
        /// the main distributor, a consumer and the grid, and the feed-in limiter sits in the
        /// current path toward the grid. Grid voltage goes to both the distributor and the limiter;
        /// the grid's current input is fed by the limiter, whose own current input comes from the
        /// distributor.
        /// </summary>
        protected void BuildNetzEigenverbrauch(Component gesamtverteiler,
            double netzSpannung, VerbrauchGruppe verbrauch)
        {
            Component netzEigenverbrauch = new Component(SimDict.VerteilerNetzVerbraucher[0],
                SimDict.VerteilerNetzVerbraucher[1], SimDict.VerteilerNetzVerbraucher[2]);
            Component netz = AddNetz(netzSpannung);
            Component verb = AddVerbraucher("", verbrauch);
            Component einspeiseaAbregler = AddEinspeiseAbregler();

            plant.ComponentInterfaces.Add(netzEigenverbrauch);

            plant.AddConnection(verb.Name, netzEigenverbrauch.Name, SimDict.port_InU, SimDict.port_OutUVer);
            plant.AddConnection(verb.Name, netzEigenverbrauch.Name, SimDict.port_OutI, SimDict.port_InIVer_soll);

            plant.AddConnection(gesamtverteiler.Name, netzEigenverbrauch.Name, SimDict.port_InU0, SimDict.port_OutU);
            plant.AddConnection(gesamtverteiler.Name, netzEigenverbrauch.Name, SimDict.port_OutI0, SimDict.port_InI);

            Connection connNetz = plant.AddConnection(netz.Name, netzEigenverbrauch.Name, SimDict.port_OutUnetz,
                SimDict.port_InU0);
            connNetz.AddPort(einspeiseaAbregler.Name, SimDict.port_InUNetz);

            plant.AddConnection(netz.Name, einspeiseaAbregler.Name, SimDict.port_InInetz, SimDict.port_OutI);
            plant.AddConnection(einspeiseaAbregler.Name, netzEigenverbrauch.Name, SimDict.port_InI, SimDict.port_OutI0);

        }

        /// <summary>
        /// Builds the whole PV side. It adds the energy balance and PV generator, decides whether
        /// 3D shading is used, loads direct and diffuse shading from the configured binary files,
        /// and moves the common minimum diffuse shading into the fields' shading components. Each
        /// module field then gets a weather zone and a reference module with its radiation chain,
        /// and each wiring gets a sub-distributor with its inverter types.
        /// </summary>
        protected void BuildPVSytem(ModelClass model, Component gesamtverteiler, double initialTemperature)
        {

            Component eBilanz = AddEnergiebilanz();
            Component pvGen = AddPVGenerator();

            ShadingAvailableIn3D = ModelClass.Instance.SystemData.Has3D && System.IO.File.Exists(ProgramConfiguration.ConfigInfo.Visu3DAbschGradeDirPath) && ModelClass.Instance.Visual3DModel.DirektAbschVorhanden;
            SimulateWithShadows = !SimulateWithoutShadow && ShadingAvailableIn3D;
            List<List<Abschattungsgrad>> dirShadows = SimulateWithShadows ? GetDirectShadowValuesFrom3DBinary(ProgramConfiguration.ConfigInfo.Visu3DAbschGradeDirPath) : null;
            List<double> difShadows = SimulateWithShadows ? GetDiffuseShadowValuesFrom3DBinary(ProgramConfiguration.ConfigInfo.Visu3DAbschGradeDiffPath) : null;
            // Runs before SetShadows, so ShadingEntity receives the diffuse values with the
            // minimum already subtracted.
            double minDifShadow = GetMinDifShadowAndRemoveFromAll(difShadows); 
            ShadingEntity.Instance.SetShadows(dirShadows, difShadows);

            int modulFeldNr = 0;
            foreach (ModuleArea pvField in model.PVModule.Modulfelder)
            {
                // Zone numbers follow the field's position in Modulfelder, starting at 0, while
                // the zone id is the field's ModulfeldId.
                Part eBilanzMeteo = AddEBilanzZoneMeteo(eBilanz, modulFeldNr, pvField.ModulfeldId.ToString());
                AddRefModulWithRadiation(pvGen, modulFeldNr, pvField, eBilanz, eBilanzMeteo, false, initialTemperature, minDifShadow);
                modulFeldNr++;
            }

            double verschiebefaktor = model.ACNetz.Verschiebefaktor.Value;
            double abregelungsfaktor =
                model.ACNetz.IstProzentualeAbregelung ? model.ACNetz.ProzentualeAbregelung.Value : 1.0;

            // With consumption or a battery system, the inverter curtailment factor is forced to
            // 1.
            if (model.SystemData.HasConsumption || model.SystemData.HasBatterySytem)
                abregelungsfaktor = 1.0;

            // mppNr is passed by reference and serves as the running cable index across all
            // wirings.
            int vschltgNr = 0;
            int mppNr = 0;
            List<PvSystem> verschaltungen = VerschaltungsGetter.GetVerschaltung(!SimulateWithShadows);
            foreach (PvSystem arte in verschaltungen)
            {
                Component gesamtverteilerWR = AddVerschaltungverteiler(gesamtverteiler, vschltgNr);
                AddWrToGesamtverteiler(pvGen, model.PVModule.Modulfelder, gesamtverteilerWR, vschltgNr, arte,
                    verschiebefaktor, abregelungsfaktor, model.KabelData, model.ACNetz, ref mppNr, eBilanz, dirShadows, difShadows);
                vschltgNr++;
            }
            // Drops the local reference to the direct-shading lists and forces a garbage
            // collection.
            dirShadows = null;
            GC.Collect();
        }

        /// <summary>
        /// Finds the smallest diffuse shading over all modules, subtracts it from each value
        /// rounded to three digits, and returns it. For example, [0.25, 0.4, 0.3] becomes [0, 0.15,
        /// 0.05] and returns 0.25. It returns 0 for null, and also as soon as any value is 0 or
        /// less, leaving the list unchanged in that case.
        /// </summary>
        private double GetMinDifShadowAndRemoveFromAll(List<double> difShadows)
        {
            if (difShadows == null)
            {
                return 0;
            }
            else
            {
                double minDifShadow = double.PositiveInfinity;
                foreach (double dif in difShadows)
                {
                    double avg = dif;
                    if (avg <= 0)
                    {
                        return 0;
                    }
                    else if (avg < minDifShadow)
                    {
                        minDifShadow = avg;
                    }
                }
                for (int i = 0; i < difShadows.Count; i++)
                {
                    difShadows[i] = Math.Round(difShadows[i] - minDifShadow, 3); 
                }
                return minDifShadow;
            }
        }

        /// <summary>
        /// Adds every inverter type of a wiring. Each gets the inverter, its AC cable, its line on
        /// the sub-distributor, the sun-height and kt inputs, the DC side from BuildPVSystem with
        /// its boost stage, and an energy-balance zone that receives six inverter flows.
        /// </summary>
        private void AddWrToGesamtverteiler(Component generator, List<ModuleArea> pvFields,
            Component verschaltungsVerteiler, int vschltgNr, PvSystem wrArten,
            double cosPhi, double abregelungsfaktor, CableModel kabelData, 
            ACNetzModel acNetz, ref int modulNr, Component eBilanz,
            List<List<Abschattungsgrad>> dirShadows, List<double> difShadows)
        {

            int wechselRichterNr = 0;
            foreach (WrObj ifElement in wrArten)
            {
                Component wechselrichter = AddWechselrichter(vschltgNr, wechselRichterNr,
                    ifElement, cosPhi, abregelungsfaktor);

                AddACKabel(modulNr, wechselrichter, kabelData, acNetz);

                ConnectVerschaltungverteilerWechselrichter(verschaltungsVerteiler, wechselrichter);

                ConnectWechselrichterRadiation(wechselrichter);
                ConnectWechselrichterRadiationTemp(wechselrichter);

                Component mpptHt = BuildPVSystem(generator, pvFields, vschltgNr, wechselRichterNr,
                    modulNr, ifElement, kabelData, acNetz, eBilanz, dirShadows, difShadows);

                ConnectWechselrichterHochsetzsteller(wechselrichter, mpptHt);

                Part eBilanzZoneWRAbgang = AddEBilanzZoneWR(eBilanz, vschltgNr, wechselRichterNr);
                plant.AddConnection(wechselrichter.Name, eBilanz.Name, SimDict.port_WRInput,
                    eBilanzZoneWRAbgang.Name + SimDict.port_part_WRInput);
                plant.AddConnection(wechselrichter.Name, eBilanz.Name, SimDict.port_WROutput,
                    eBilanzZoneWRAbgang.Name + SimDict.port_part_WROutput);
                plant.AddConnection(wechselrichter.Name, eBilanz.Name, SimDict.port_WREverlustEtaAnpassung,
                    eBilanzZoneWRAbgang.Name + SimDict.port_part_WRetaAnpassungVerlust);
                plant.AddConnection(wechselrichter.Name, eBilanz.Name, SimDict.port_WREverlustZusatzAbregelung,
                    eBilanzZoneWRAbgang.Name + SimDict.port_part_WREverlustZusätzlicheAbregelung);
                plant.AddConnection(wechselrichter.Name, eBilanz.Name, SimDict.port_WREverlustACKabel,
                    eBilanzZoneWRAbgang.Name + SimDict.port_part_WRkabelACVerlust);
                plant.AddConnection(wechselrichter.Name, eBilanz.Name, SimDict.port_WROutAnzahlWR,
                    eBilanzZoneWRAbgang.Name + SimDict.port_part_WRAnzahlWR);

                wechselRichterNr++;
                // Advances the shared cable index by the unit count in 3D direct-shading mode,
                // otherwise by 1. Two types with Haeufigkeit 3 and 2 use indices 0 and 3 and leave
                // 5 in 3D mode, or use 0 and 1 and leave 2 otherwise.
                if (ModelClass.Instance.SystemData.Has3D && ModelClass.Instance.Visual3DModel.DirektAbschVorhanden)
                    modulNr = modulNr + ifElement.Haeufigkeit;
                else
                    modulNr = modulNr + 1;
            }
        }

        protected void BuildZusatzgenerator(Component inselnetz,
            ZusatzgeneratorModel zusatzgenerator)
        {
            Component generator = AddZusatzgenerator(zusatzgenerator);
            ConnectGeneratorInselnetz(generator, inselnetz);
        }

        /// <summary>
        /// Links the battery to the cluster for power, voltage and SOC. The voltage link gets
        /// initialU and the SOC link the average SOC as the extra AddConnection argument.
        /// </summary>
        protected void ConnectBatterieCluster(Component Batterie, Component Cluster, string initialU, string averageSocValue)
        {
            plant.AddConnection(Batterie.Name, Cluster.Name, 
                SimDict.port_InP, SimDict.port_OutPbatt);
            plant.AddConnection(Batterie.Name, Cluster.Name, 
                SimDict.port_OutU, SimDict.port_InUbatt, initialU);
            plant.AddConnection(Batterie.Name, Cluster.Name, 
                SimDict.port_SOC10, SimDict.port_InSOC, averageSocValue);
        }

        /// <summary>
        /// Connects a cluster to its terminal part on the island grid. Voltage and set current go
        /// to the cluster, and actual current and SOC come back. The SOC link gets the average SOC,
        /// and the load-strategy link gets '1', as the extra argument.
        /// </summary>
        protected void ConnectClusterInselnetz(Component Cluster, Component Inselnetz, Part AnschlussCluster, string averageSocValue)
        {

            plant.AddConnection(Inselnetz.Name, Cluster.Name, AnschlussCluster.Name + 
                SimDict.port_part_OutUcluster, SimDict.port_InUcluster);

            plant.AddConnection(Inselnetz.Name, Cluster.Name, AnschlussCluster.Name 
                + SimDict.port_part_OutIcluster_soll, SimDict.port_InIcluster_soll);

            plant.AddConnection(Inselnetz.Name, Cluster.Name, AnschlussCluster.Name 
                + SimDict.port_part_InIcluster_ist, SimDict.port_OutIcluster_ist);

            plant.AddConnection(Inselnetz.Name, Cluster.Name, AnschlussCluster.Name 
                + SimDict.port_part_InSOC, SimDict.port_OutSOC, averageSocValue);

            plant.AddConnection(Inselnetz.Name, Cluster.Name, 
                AnschlussCluster.Name + SimDict.port_part_InLoadStrategy, 
                SimDict.port_OutLoadStrategy, "1");
        }

        protected void ConnectConstante(Part pvFeld, Component pvGen, Component U)
        {
            plant.AddConnection(U.Name, pvGen.Name, SimDict.port_WertOut, pvFeld.Name + SimDict.port_part_InIFeldTracker);
        }

        protected void ConnectGesamtVerteilerVerschaltungVerteiler(Component Gesamtverteiler, Component Verschaltungverteiler, Part Linie)
        {
            plant.AddConnection(Gesamtverteiler.Name, Verschaltungverteiler.Name, Linie.Name + SimDict.port_part_OutU, SimDict.port_InU0);
            plant.AddConnection(Gesamtverteiler.Name, Verschaltungverteiler.Name, Linie.Name + SimDict.port_part_InI, SimDict.port_OutI0);
        }

        protected void ConnectMeteoPvRefModulAlt(Component meteo, Component pvGen,
            Part pvRefModul)
        {
            plant.AddConnection(meteo.Name, pvGen.Name, SimDict.port_OutG, pvRefModul.Name + SimDict.port_part_G);
        }

        /// <summary>
        /// Connects a PV field to its tracker (characteristic, STC power, current and optimizer
        /// curtailment), then connects all loss and yield outputs of the field and tracker to the
        /// field's energy-balance zone. The STC-power connection is reused, so the zone reads the
        /// same value the tracker does.
        /// </summary>
        protected void ConnectMppTrackerPVFeld(Component mppTracker, Component pvGen, 
            Part pvFeld, Component eBilanz, Part bilanzPV)
        {
            plant.AddConnection(pvGen.Name, mppTracker.Name, pvFeld.Name + SimDict.port_part_OutKennlinie, SimDict.port_MPPTracker_InKennlinie);
            Connection connSTCPower = plant.AddConnection(pvGen.Name, mppTracker.Name, pvFeld.Name + SimDict.port_part_PVFeld_STCPower, SimDict.port_InSTCPower);
            plant.AddConnection(pvGen.Name, mppTracker.Name, pvFeld.Name + SimDict.port_part_InIFeldTracker, SimDict.port_MPPTracker_OutIFeld);
            plant.AddConnection(pvGen.Name, mppTracker.Name, pvFeld.Name + SimDict.port_part_InPPoptimizerAbregelung, SimDict.port_MPPTracker_OutPPoptimizerAbregelung);

            //Verbindungen PVFeld-Energiebilanz
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_TotalArea, bilanzPV.Name + SimDict.port_part_PVTotalArea);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustVerschmutzung, bilanzPV.Name + SimDict.port_part_PVVerschmutzung);
            connSTCPower.AddPort(eBilanz.Name, bilanzPV.Name + SimDict.port_part_PVSTCPower);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_Eideal, bilanzPV.Name + SimDict.port_part_PVEideal);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EidealUnverschattet, bilanzPV.Name + SimDict.port_part_PVEidealUnverschattet);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustTemperatur, bilanzPV.Name + SimDict.port_part_PVEtempVerlust);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustDioden, bilanzPV.Name + SimDict.port_part_PVEdiodenVerlust);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustMismatchUser, bilanzPV.Name + SimDict.port_part_PVEmismatchUserVerlust);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustMismatch, bilanzPV.Name + SimDict.port_part_PVEmismatchVerlust);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EgewinnOhmisch, bilanzPV.Name + SimDict.port_part_PVEohmischGewinn);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustStringVerkabelung, bilanzPV.Name + SimDict.port_part_PVEstringVerkabelungVerlust);
            plant.AddConnection(pvGen.Name, eBilanz.Name, pvFeld.Name + SimDict.port_part_PVFeld_EverlustDCKabel, bilanzPV.Name + SimDict.port_part_PVEkabelDCVerlust);

             //Verbindungen MPPTracker-Energiebilanz
            plant.AddConnection(mppTracker.Name, eBilanz.Name, SimDict.port_MPPTracker_Ea, bilanzPV.Name + SimDict.port_part_PVEtrackerInput);
            plant.AddConnection(mppTracker.Name, eBilanz.Name, SimDict.port_MPPTracker_Eb, bilanzPV.Name + SimDict.port_part_PVEtrackerOutput);
            plant.AddConnection(mppTracker.Name, eBilanz.Name, SimDict.port_MPPTracker_EverlustAbregelungU, bilanzPV.Name + SimDict.port_part_PVEabregelungUVerlust);
            plant.AddConnection(mppTracker.Name, eBilanz.Name, SimDict.port_MPPTracker_EverlustAbregelungI, bilanzPV.Name + SimDict.port_part_PVEabregelungIVerlust);
            plant.AddConnection(mppTracker.Name, eBilanz.Name, SimDict.port_MPPTracker_EverlustAbregelungP, bilanzPV.Name + SimDict.port_part_PVEabregelungPVerlust);
            plant.AddConnection(mppTracker.Name, eBilanz.Name, SimDict.port_MPPTracker_EverlustAbregelungPAC, bilanzPV.Name + SimDict.port_part_PVEabregelungPACVerlust);
        }

        protected void ConnectNetzMPPTracker(Component Netz, Component MPPTracker)
        {
            plant.AddConnection(Netz.Name, MPPTracker.Name, SimDict.port_OutUnetz, SimDict.port_U);
            plant.AddConnection(Netz.Name, MPPTracker.Name, SimDict.port_InInetz, SimDict.port_I);
        }

        /// <summary>
        /// Links the distributor's voltage input and current output to the grid's voltage output
        /// and current input.
        /// </summary>
        protected void ConnectNetzVerteiler(Component Netz, Component Verteiler)
        {
            plant.AddConnection(Verteiler.Name, Netz.Name, SimDict.port_InU0, SimDict.port_OutUnetz);
            plant.AddConnection(Verteiler.Name, Netz.Name, SimDict.port_OutI0, SimDict.port_InInetz);
        }

        protected void ConnectRadiationAndRefModul(Component Reflection, Component pvGen, Part PVRefModul)
        {
            plant.AddConnection(Reflection.Name, pvGen.Name, SimDict.port_einstrahlungNettoOut, PVRefModul.Name + SimDict.port_part_G);
            plant.AddConnection(Reflection.Name, pvGen.Name, SimDict.port_einstrahlungIsotropOut, PVRefModul.Name + SimDict.port_part_einstrahlungDiffusIn);
        }

        /// <summary>
        /// Consumer i uses voltage port i but current port i + 1 on the island grid, so consumer 0
        /// uses voltage port 0 and current port 1.
        /// </summary>
        protected void ConnectVerbraucherInselnetz(int i, Component Verbraucher, Component Inselnetz)
        {

            plant.AddConnection(Verbraucher.Name, Inselnetz.Name, SimDict.port_OutI, SimDict.port_InIver + i + 1);
            plant.AddConnection(Verbraucher.Name, Inselnetz.Name, SimDict.port_InU, SimDict.port_OutUver + i);
        }

        /// <summary>
        /// Same port offsets as ConnectVerbraucherInselnetz, but the voltage port name comes from
        /// port_OutUVer.
        /// </summary>
        protected void ConnectVerbraucherOnGridNetz(int i, Component Verbraucher, Component Inselnetz)
        {
            plant.AddConnection(Verbraucher.Name, Inselnetz.Name, SimDict.port_OutI, SimDict.port_InIver + i + 1);
            plant.AddConnection(Verbraucher.Name, Inselnetz.Name, SimDict.port_InU, SimDict.port_OutUVer + i);
        }

        /// <summary>
        /// Each inverter gets its own line part on the sub-distributor, named after the inverter.
        /// </summary>
        protected void ConnectVerschaltungverteilerWechselrichter(Component Verschaltungverteiler, Component Wechselrichter)
        {

            Part line = Verschaltungverteiler.AddPart(SimDict.Leitung[0] + Wechselrichter.Name, SimDict.Leitung[1]);
            plant.AddConnection(Verschaltungverteiler.Name, Wechselrichter.Name, line.Name + SimDict.port_part_OutU, SimDict.port_InUNetz);
            plant.AddConnection(Verschaltungverteiler.Name, Wechselrichter.Name, line.Name + SimDict.port_part_InI, SimDict.port_OutIAC);
        }

        protected void ConnectWechselrichterHochsetzsteller(Component Wechselrichter, Component Wechselrichterhochsetzsteller)
        {
            plant.AddConnection(Wechselrichterhochsetzsteller.Name, Wechselrichter.Name, SimDict.port_OutUDC, SimDict.port_InUDC);
            plant.AddConnection(Wechselrichterhochsetzsteller.Name, Wechselrichter.Name, SimDict.port_OutIDC, SimDict.port_InIDC);
            plant.AddConnection(Wechselrichterhochsetzsteller.Name, Wechselrichter.Name, SimDict.port_OutPDCTest, SimDict.port_InPDCTest);
            plant.AddConnection(Wechselrichterhochsetzsteller.Name, Wechselrichter.Name, SimDict.port_OutSTCPower, SimDict.port_InSTCPower);
            plant.AddConnection(Wechselrichterhochsetzsteller.Name, Wechselrichter.Name, SimDict.port_InPDCmaxACAbregelung, SimDict.port_OutPDCmaxACAbregelung);
        }

        /// <summary>
        /// Each tracker gets its own terminal part on the boost stage, named after the tracker,
        /// carrying DC voltage, current, tested power, STC power and the AC curtailment limit.
        /// </summary>
        protected void ConnectHochsetzstellerMPPTracker(Component WechselrichterHochsetzsteller, Component MPPTracker)
        {
            Part anschlussHochsetzsteller = WechselrichterHochsetzsteller.AddPart(SimDict.AnschlussHochsetzsteller[0] + MPPTracker.Name, SimDict.AnschlussHochsetzsteller[1]);

            plant.AddConnection(MPPTracker.Name, WechselrichterHochsetzsteller.Name, SimDict.port_OutUDC, anschlussHochsetzsteller.Name + SimDict.port_part_InUDC);
            plant.AddConnection(MPPTracker.Name, WechselrichterHochsetzsteller.Name, SimDict.port_OutIDC, anschlussHochsetzsteller.Name + SimDict.port_part_InIDC);
            plant.AddConnection(MPPTracker.Name, WechselrichterHochsetzsteller.Name, SimDict.port_OutPDCTest, anschlussHochsetzsteller.Name + SimDict.port_part_InPDCTest);
            plant.AddConnection(MPPTracker.Name, WechselrichterHochsetzsteller.Name, SimDict.port_OutSTCPower, anschlussHochsetzsteller.Name + SimDict.port_part_InSTCPower);
            plant.AddConnection(MPPTracker.Name, WechselrichterHochsetzsteller.Name, SimDict.port_InPDCmaxACAbregelung, anschlussHochsetzsteller.Name + SimDict.port_part_OutPDCmaxACAbregelung);
        }

        private void ConnectGeneratorInselnetz(Component gen, Component inselNetz)
        {
            plant.AddConnection(gen.Name, inselNetz.Name, SimDict.port_InI, SimDict.port_OutIgen_ist);
            plant.AddConnection(gen.Name, inselNetz.Name, SimDict.port_InU, SimDict.port_OutUgen);
        }

        private void ConnectWechselrichterRadiation(Component Wechselrichter)
        {
            ConnectionMeteoSunCoordinatesHeight.AddPort(Wechselrichter.Name, SimDict.port_hSonneIn);
        }

        /// <summary>
        /// The clearness index kt from horizontal radiation reaches every inverter through one
        /// connection created on first use.
        /// </summary>
        private void ConnectWechselrichterRadiationTemp(Component Wechselrichter)
        {
            if (ConnectionRadiationKt == null)
                ConnectionRadiationKt = plant.AddConnection(RadiationHorizontal.Name, Wechselrichter.Name, SimDict.port_kt, SimDict.port_kt);
            else
                ConnectionRadiationKt.AddPort(Wechselrichter.Name, SimDict.port_kt);
        }

        /// <summary>
        /// Returns the day-weighted average of the generator SOC settings as a fraction. Inside the
        /// window from Time1Secs to Time2Secs the mean of SOC3 and SOC4 applies, and outside it the
        /// mean of SOC1 and SOC2, matching MakeSocControl; the two durations always add up to
        /// 86400. For example, 50 outside for 8 hours and 80 inside for 16 hours gives 70, written
        /// as 0.7. Results below 0.4 are raised to 0.4.
        /// </summary>
        protected string GetAverageSocValue(ZusatzgeneratorModel genData)
        {
            double avgSoc1 = (genData.SOCStart.SOC1.Value + genData.SOCStart.SOC2.Value) / 2;
            double avgSoc2 = (genData.SOCStart.SOC3.Value + genData.SOCStart.SOC4.Value) / 2;

            double time1 = genData.SOCStart.Time1Secs.ToDouble();
            double time2 = genData.SOCStart.Time2Secs.ToDouble();

            double add1 = 86400 - time2 + time1;
            double add2 = time2 - time1;

            double avgSocOverall = ((avgSoc1 * add1) + (avgSoc2 * add2)) / (add1 + add2);
            avgSocOverall = (avgSocOverall / 100.0).Round(4);
            if (avgSocOverall < 0.4)
            {
                avgSocOverall = 0.4;
            }

            return avgSocOverall.ToInvString();
        }

        /// <summary>
        /// Splits a pair list into two separator-joined strings: Value1 into howMuch and Value2
        /// into howLong. The list must not be empty, since Last() throws; no separator follows an
        /// element that compares equal to the last one.
        /// </summary>
        private void SplitIToC(List<TupelViewModel<double, double>> valueList, out string howMuch, out string howLong)
        {
            StringBuilder sbStrom = new StringBuilder();
            StringBuilder sbZeit = new StringBuilder();

            TupelViewModel<double, double> last = valueList.Last();
            foreach (TupelViewModel<double, double> t in valueList)
            {
                sbStrom.Append(t.Value1.ToInvString());
                sbZeit.Append(t.Value2.ToInvString());
                if (t != last)
                {
                    sbStrom.Append(valueSeparator);
                    sbZeit.Append(valueSeparator);
                }
            }

            howMuch = sbStrom.ToString();
            howLong = sbZeit.ToString();
        }

        /// <summary>
        /// Turns one module's list of shading changes into 'flag;value' series joined by commas:
        /// times with flag 0, horizontal values with 1 and vertical values with 2. Substring(1)
        /// removes the leading comma. AddPvModul reads indices 0, 1 and 2; an empty list would make
        /// Substring throw.
        /// </summary>
        private List<string> SplitIToC(List<Abschattungsgrad> valueList)
        {
            List<string> toReturn = new List<string>();
            for (int i = 0; i < 3; i++)
            {
                StringBuilder sbZeit = new StringBuilder();
                for (int j = 0; j < valueList.Count; j++)
                {
                    sbZeit.Append(",0;" + valueList[j].time);
                }
                toReturn.Add(sbZeit.ToString().Substring(1));

                sbZeit = new StringBuilder();
                for (int j = 0; j < valueList.Count; j++)
                {
                    sbZeit.Append(",1;" + valueList[j].hor);
                }
                toReturn.Add(sbZeit.ToString().Substring(1));

                sbZeit = new StringBuilder();
                for (int j = 0; j < valueList.Count; j++)
                {
                    sbZeit.Append(",2;" + valueList[j].ver);
                }
                toReturn.Add(sbZeit.ToString().Substring(1));
            }

            return toReturn;
        }

        /// <summary>
        /// Builds step evenly spaced time stamps, starting at 0 and staying below SimTimes.EinJahr.
        /// step must divide EinJahr exactly, or a plain Exception is thrown; a step of 0 makes
        /// DivRem throw DivideByZeroException. For example, a year of 12 units with step 4 gives
        /// 0;3;6;9.
        /// </summary>
        private string GetReihe(int step)
        {
            int stundenImJahr = SimTimes.EinJahr;
            int rest;
            Math.DivRem(SimTimes.EinJahr, step, out rest);

            if (rest != 0)
                throw new Exception();

            int toAdd = stundenImJahr / step;

            StringBuilder sb = new StringBuilder();
            for (int i = 0; i < SimTimes.EinJahr; i = i + toAdd)
            {
                sb.Append(valueSeparator + i.ToInvString());
            }

            return sb.ToString().Remove(0, 1);
        }

        /// <summary>
        /// Builds time stamps that start at -EinHalbeStunde and advance by EineStunde each,
        /// stopping before EinJahr - EinHalbeStunde.
        /// </summary>
        private string GetHalbeStundeReihe()
        {
            StringBuilder timeString = new StringBuilder();
            for (int i = -SimTimes.EinHalbeStunde; i < SimTimes.EinJahr - SimTimes.EinHalbeStunde; i = i + SimTimes.EineStunde)
            {
                timeString.Append(valueSeparator + i.ToInvString());
            }
            return timeString.Remove(0, 1).ToString();
        }

        /// <summary>
        /// Reads direct shading per module from the 3D binary file. A 12-byte header holds three
        /// Int32 values: module count, step length in minutes and step count. Each step then holds
        /// three bytes per module; the second and third are the horizontal and vertical shading,
        /// clamped to 100. Each module keeps only the steps where either value changes, stamped
        /// with step × minutes × 60 seconds, so step 4 of 15 minutes is 3600.
        /// </summary>
        public static List<List<Abschattungsgrad>> GetDirectShadowValuesFrom3DBinary(string filePath)
        {
            BufferedStream br = new BufferedStream(new FileStream(filePath, FileMode.Open));
            byte[] intByte = new byte[12];
            br.Read(intByte, 0, intByte.Length);
            // BitConverter reads these integers in the machine's byte order.
            int anzModule = BitConverter.ToInt32(intByte, 0);
            int stepMins = BitConverter.ToInt32(intByte, 4);
            int anzSteps = BitConverter.ToInt32(intByte, 8);

            List<List<Abschattungsgrad>> toReturn = new List<List<Abschattungsgrad>>();

            int byteStep = 3;
            int anzBytes = anzModule * byteStep;
            byte[] intBy = new byte[anzBytes];
            for (int i = 0; i < anzSteps; i++)
            {
                int time = (stepMins * 60) * i;
                List<Abschattungsgrad> shadings = new List<Abschattungsgrad>();
                br.Read(intBy, 0, intBy.Length);
                for (int j = 0; j < anzBytes; j = j + byteStep)
                {
                    byte hor = intBy[1 + j];
                    byte ver = intBy[2 + j];
                    bool user = false;
                    // A horizontal byte of 254 sets user, is clamped like any value over 100, and
                    // ends that step's scan after the current module, so the step yields fewer
                    // entries than modules.
                    if (hor > 100)
                    {
                        if (hor == 254)
                            user = true;
                        hor = 100;
                    }
                    if (ver > 100)
                        ver = 100;

                    shadings.Add(new Abschattungsgrad(time, (sbyte)(hor), (sbyte)ver));

                    if (user)
                        break;
                }
                // The first step seeds one list per module; if that step was cut short, modules
                // without an entry copy the first module's value.
                if (toReturn.Count == 0)
                {
                    for (int j = 0; j < anzModule; j++)
                    {
                        toReturn.Add(new List<Abschattungsgrad>());
                        Abschattungsgrad seed = j < shadings.Count ? shadings[j] : shadings[0];
                        toReturn[j].Add(new Abschattungsgrad(seed.time, seed.hor, seed.ver));
                    }
                }
                else
                {
                    // Later steps are used only when they have one entry per module, so steps cut
                    // short are skipped. A module gets a new entry only when its horizontal or
                    // vertical value differs from its last entry.
                    bool change = toReturn.Count == shadings.Count;
                    if (change)
                    {
                        for (int j = 0; j < anzModule; j++)
                        {
                            if (toReturn[j].Last().hor != shadings[j].hor || toReturn[j].Last().ver != shadings[j].ver)
                            {
                                toReturn[j].Add(new Abschattungsgrad(shadings[j].time, shadings[j].hor, shadings[j].ver));
                            }
                        }
                    }
                }
            }
            br.Close();
            return toReturn;
        }

        /// <summary>
        /// Reads diffuse shading: an Int32 module count followed by one Int32 per module, each
        /// divided by 100, so 35 becomes 0.35.
        /// </summary>
        public static List<double> GetDiffuseShadowValuesFrom3DBinary(string filePath)
        {
            byte[] intByte3 = File.ReadAllBytes(filePath);
            int anzModule = BitConverter.ToInt32(intByte3, 0);

            List<double> toReturn = new List<double>();

            for (int i = 0; i < anzModule; i++)
            {
                // Offsets start at 4 because the first Int32 holds the count.
                int value = BitConverter.ToInt32(intByte3, (1 + i)*4);
                toReturn.Add(value / 100.0);
            }


            return toReturn;
        }
    }
}
