/*
 * Builds and copies the cluster models of a battery configuration. The presenter holds a
 * ClusterkonfigurationModel in Data. CopyCluster duplicates one cluster into a new ClusterModel
 * that is not attached to anything. LeaveDialog replaces the cluster list of a given configuration
 * with models built from Cluster entries, then saves the program settings. InitNumbers and
 * GetPagewirings split a list of wirings into pages: the first turns a page number into a 1-based
 * inclusive range, and the second cuts that range out. IstAutonomieZeit reads the global
 * ModelClass singleton rather than Data.
 */
namespace QuareTix.PV.Main.Cluster;

using System;
using System.Linq;
using System.Collections.Generic;
using System.Windows.Forms;
using Main.Properties;
using QuareTix.PV.ViewModels;

public class ClustersPresenter : IClustersPresenter
{
    #region Private
    /// <summary>
    /// Configuration the presenter works on; CopyCluster reads its cluster count to number the
    /// copy.
    /// </summary>
    public ClusterkonfigurationModel Data;
    /// <summary>
    /// Starts empty in the constructor. GetVerschaltungen hands out this same list, so anything a
    /// caller adds to it shows up in CountVerschaltungen.
    /// </summary>
    private List<ClusterkonfigurationModel> Verschaltungen; 
    #endregion

    public int CountVerschaltungen
    {
        get 
        {
            return Verschaltungen.Count; 
        }
    }

    public ClustersPresenter(ClusterkonfigurationModel Data)
    {
        this.Data = Data;
        Verschaltungen = new List<ClusterkonfigurationModel>();
    }

    public List<ClusterkonfigurationModel> GetVerschaltungen()
    {
        return Verschaltungen;
    }

    /// <summary>
    /// Autonomy time for the total battery energy of the configuration held by ModelClass.Instance.
    /// It is computed again on every get and does not look at Data, so it follows whatever the
    /// singleton holds at that moment.
    /// </summary>
    public double IstAutonomieZeit
    {
        get
        {
            return ModelClass.Instance.VerbrauchData.IstAutonomiezeit(
                        ModelClass.Instance.Clusterkonfiguration.GesamtBatterieenergieKwh);
        }
    }

    /// <summary>
    /// Returns a new cluster with the counts, inverter stage settings, inverter and battery
    /// parameters and both curves of ClusterToCopy. The copy is not added to Data.Clusters; the
    /// caller has to add it.
    /// </summary>
    public ClusterModel CopyCluster(ClusterModel ClusterToCopy)
    {
        #region Nachbilden
        ClusterModel TempCluster = new ClusterModel();
        //Standardvariablen
        TempCluster.ClusterName = Resources.RS_Cluster + " " + (Data.Clusters.Count + 1);
        TempCluster.AnzahlBatt.Value = ClusterToCopy.AnzahlBatt.Value;
        TempCluster.AnzahlBattReihe = ClusterToCopy.AnzahlBattReihe;
        TempCluster.AnzahlWR.Value = ClusterToCopy.AnzahlWR.Value;
        //Batteriewechselrichter
        TempCluster.BattWechselrichter.Time1Stufe1.Value = ClusterToCopy.BattWechselrichter.Time1Stufe1.Value;
        TempCluster.BattWechselrichter.Time2Stufe1.Value = ClusterToCopy.BattWechselrichter.Time2Stufe1.Value;
        TempCluster.BattWechselrichter.SocStufe1.Value = ClusterToCopy.BattWechselrichter.SocStufe1.Value;
        TempCluster.BattWechselrichter.Time1Stufe2.Value = ClusterToCopy.BattWechselrichter.Time1Stufe2.Value;
        TempCluster.BattWechselrichter.Time2Stufe2.Value = ClusterToCopy.BattWechselrichter.Time2Stufe2.Value;
        TempCluster.BattWechselrichter.SocStufe2.Value = ClusterToCopy.BattWechselrichter.SocStufe2.Value;
        TempCluster.BattWechselrichter.SocStufe3.Value = ClusterToCopy.BattWechselrichter.SocStufe3.Value;

        TempCluster.BattWechselrichter.Parameter.AC_RatedVoltage = ClusterToCopy.BattWechselrichter.Parameter.AC_RatedVoltage;
        TempCluster.BattWechselrichter.Parameter.AC_RatedPower_25C = ClusterToCopy.BattWechselrichter.Parameter.AC_RatedPower_25C;
        TempCluster.BattWechselrichter.Parameter.AC_30MinPower = ClusterToCopy.BattWechselrichter.Parameter.AC_30MinPower;
        TempCluster.BattWechselrichter.Parameter.AC_60MinPower = ClusterToCopy.BattWechselrichter.Parameter.AC_60MinPower;
        TempCluster.BattWechselrichter.Parameter.AC_MaxGenCurrent = ClusterToCopy.BattWechselrichter.Parameter.AC_MaxGenCurrent;
        TempCluster.BattWechselrichter.Parameter.Available = ClusterToCopy.BattWechselrichter.Parameter.Available;
        TempCluster.BattWechselrichter.Parameter.Batt_MinInputVoltage = ClusterToCopy.BattWechselrichter.Parameter.Batt_MinInputVoltage;
        TempCluster.BattWechselrichter.Parameter.Batt_MaxInputVoltage = ClusterToCopy.BattWechselrichter.Parameter.Batt_MaxInputVoltage;
        TempCluster.BattWechselrichter.Parameter.Batt_RatedInputVoltage = ClusterToCopy.BattWechselrichter.Parameter.Batt_RatedInputVoltage;
        TempCluster.BattWechselrichter.Parameter.Batt_MaxCurrent = ClusterToCopy.BattWechselrichter.Parameter.Batt_MaxCurrent;
        TempCluster.BattWechselrichter.Parameter.Can1PhaseSystems = ClusterToCopy.BattWechselrichter.Parameter.Can1PhaseSystems;
        TempCluster.BattWechselrichter.Parameter.Can2PhaseSystems = ClusterToCopy.BattWechselrichter.Parameter.Can2PhaseSystems;
        TempCluster.BattWechselrichter.Parameter.Can3PhaseSystems = ClusterToCopy.BattWechselrichter.Parameter.Can3PhaseSystems;
        TempCluster.BattWechselrichter.Parameter.Consumption_WithoutLast = ClusterToCopy.BattWechselrichter.Parameter.Consumption_WithoutLast;
        TempCluster.BattWechselrichter.Parameter.Consumption_Standby = ClusterToCopy.BattWechselrichter.Parameter.Consumption_Standby;
        TempCluster.BattWechselrichter.Parameter.CompanyName = ClusterToCopy.BattWechselrichter.Parameter.CompanyName;
        TempCluster.BattWechselrichter.Parameter.ID = ClusterToCopy.BattWechselrichter.Parameter.ID;
        TempCluster.BattWechselrichter.Parameter.MaxNumberParallel1Phase = ClusterToCopy.BattWechselrichter.Parameter.MaxNumberParallel1Phase;
        TempCluster.BattWechselrichter.Parameter.MaxNumberParallel2Phase = ClusterToCopy.BattWechselrichter.Parameter.MaxNumberParallel2Phase;
        TempCluster.BattWechselrichter.Parameter.MaxNumberParallel3Phase = ClusterToCopy.BattWechselrichter.Parameter.MaxNumberParallel3Phase;
        TempCluster.BattWechselrichter.Parameter.Name = ClusterToCopy.BattWechselrichter.Parameter.Name;
        TempCluster.BattWechselrichter.Parameter.Units = ClusterToCopy.BattWechselrichter.Parameter.Units;            

        // The efficiency curve is rebuilt point by point into new TupelViewModel objects, so
        // editing the copy's points leaves the source cluster's curve unchanged.
        var temp = new List<TupelViewModel<double, double>>();

        foreach (var pair in ClusterToCopy.BattWechselrichter.Parameter.EfficiencyCalc1)
        {
            var val = pair;
            temp.Add(new TupelViewModel<double, double>()
            {
                Value1 = val.Value1,
                Value2 = val.Value2
            });
        }
        TempCluster.BattWechselrichter.Parameter.EfficiencyCalc1 = temp;


        //Batterie
        TempCluster.Batterie.LadeMaxProzent.Value = ClusterToCopy.Batterie.LadeMaxProzent.Value;
        TempCluster.Batterie.Lade1.Value = ClusterToCopy.Batterie.Lade1.Value;
        TempCluster.Batterie.Lade2.Value = ClusterToCopy.Batterie.Lade2.Value;
        TempCluster.Batterie.Lade3.Value = ClusterToCopy.Batterie.Lade3.Value;
        TempCluster.Batterie.ULade1.Value = ClusterToCopy.Batterie.ULade1.Value;
        TempCluster.Batterie.ULade2.Value = ClusterToCopy.Batterie.ULade2.Value;
        TempCluster.Batterie.ULade3.Value = ClusterToCopy.Batterie.ULade3.Value;
        TempCluster.Batterie.ULadeFloat.Value = ClusterToCopy.Batterie.ULadeFloat.Value;
        TempCluster.Batterie.Zyklus2.Value = ClusterToCopy.Batterie.Zyklus2.Value;
        TempCluster.Batterie.Zyklus3.Value = ClusterToCopy.Batterie.Zyklus3.Value;
            

        TempCluster.Batterie.BatterieDBParameter.ID = ClusterToCopy.Batterie.BatterieDBParameter.ID;
        TempCluster.Batterie.BatterieDBParameter.Name = ClusterToCopy.Batterie.BatterieDBParameter.Name;
        TempCluster.Batterie.BatterieDBParameter.ConstructionId = ClusterToCopy.Batterie.BatterieDBParameter.ConstructionId;
        TempCluster.Batterie.BatterieDBParameter.GridId = ClusterToCopy.Batterie.BatterieDBParameter.GridId;
        TempCluster.Batterie.BatterieDBParameter.ChargeEfficiency = ClusterToCopy.Batterie.BatterieDBParameter.ChargeEfficiency;
        TempCluster.Batterie.BatterieDBParameter.DischargeEfficiency = ClusterToCopy.Batterie.BatterieDBParameter.DischargeEfficiency;
        TempCluster.Batterie.BatterieDBParameter.Selfdischarge = ClusterToCopy.Batterie.BatterieDBParameter.Selfdischarge;
        TempCluster.Batterie.BatterieDBParameter.RatedVoltage = ClusterToCopy.Batterie.BatterieDBParameter.RatedVoltage;
        TempCluster.Batterie.BatterieDBParameter.InternalResistance = ClusterToCopy.Batterie.BatterieDBParameter.InternalResistance;
        TempCluster.Batterie.BatterieDBParameter.LifeCycles = ClusterToCopy.Batterie.BatterieDBParameter.LifeCycles;
        TempCluster.Batterie.BatterieDBParameter.Length = ClusterToCopy.Batterie.BatterieDBParameter.Length;
        TempCluster.Batterie.BatterieDBParameter.Width = ClusterToCopy.Batterie.BatterieDBParameter.Width;
        TempCluster.Batterie.BatterieDBParameter.Height = ClusterToCopy.Batterie.BatterieDBParameter.Height;
        TempCluster.Batterie.BatterieDBParameter.Weight = ClusterToCopy.Batterie.BatterieDBParameter.Weight;
        TempCluster.Batterie.BatterieDBParameter.NumberOfCellsSerie = ClusterToCopy.Batterie.BatterieDBParameter.NumberOfCellsSerie;
        TempCluster.Batterie.BatterieDBParameter.BatteryTypeId = ClusterToCopy.Batterie.BatterieDBParameter.BatteryTypeId;
        TempCluster.Batterie.BatterieDBParameter.CompanyName = ClusterToCopy.Batterie.BatterieDBParameter.CompanyName;
        TempCluster.Batterie.BatterieDBParameter.Units = ClusterToCopy.Batterie.BatterieDBParameter.Units;
        TempCluster.Batterie.BatterieDBParameter.Batterietyp = ClusterToCopy.Batterie.BatterieDBParameter.Batterietyp;
        TempCluster.Batterie.BatterieDBParameter.Anwendung = ClusterToCopy.Batterie.BatterieDBParameter.Anwendung;
        TempCluster.Batterie.BatterieDBParameter.Construction = ClusterToCopy.Batterie.BatterieDBParameter.Construction;
        TempCluster.Batterie.BatterieDBParameter.Gitterbauart = ClusterToCopy.Batterie.BatterieDBParameter.Gitterbauart;
        TempCluster.Batterie.BatterieDBParameter.Discontinued = ClusterToCopy.Batterie.BatterieDBParameter.Discontinued;

        // Same point-by-point rebuild for the battery capacity curve, which is passed to
        // SetCapacityCurrentCurve instead of being assigned to the property.
        var temp2 = new List<TupelViewModel<double, double>>();

        foreach (var pair in ClusterToCopy.Batterie.BatterieDBParameter.CapacityCurrentCurve1)
        {
            var val = pair;
            temp2.Add(new TupelViewModel<double, double>()
            {
                Value1 = val.Value1,
                Value2 = val.Value2
            });
        }
        TempCluster.Batterie.SetCapacityCurrentCurve(temp2);

        #endregion

        return TempCluster;
    }

    #region InitNumbers
    /// <summary>
    /// Turns the 1-based page number Num into the 1-based inclusive range of wirings on that page,
    /// with VS_ProSeite entries per page. Example: Num 3, VS_ProSeite 4 and WiringCount 10 give
    /// aFrom 9 and aTo min(12, 10) = 10. For a page past the end, such as Num 4, aFrom 13 exceeds
    /// aTo 10, and GetPagewirings answers that with an empty list.
    /// </summary>
    public void InitNumbers(int Num, int VS_ProSeite, int WiringCount, out int aTo, out int aFrom)
    {
        aTo = Math.Min(Num * VS_ProSeite, WiringCount);
        aFrom = Num * VS_ProSeite - VS_ProSeite + 1;
    }
    #endregion

    #region GetPagewirings
    /// <summary>
    /// Cuts the range produced by InitNumbers out of Wirings. A normal page comes back as a new
    /// list from GetRange, while the first two early returns hand back Wirings itself.
    /// </summary>
    public List<List<Cluster>> GetPagewirings(int aFrom, int aTo, List<List<Cluster>> Wirings)
    {
        // An aTo beyond the end returns all wirings rather than one page; InitNumbers does not
        // produce this when its WiringCount equals Wirings.Count.
        if (aTo > Wirings.Count)
            return Wirings;
        if (Wirings.Count == 0)
            return Wirings;
        if (aFrom > aTo)
            return new List<List<Cluster>>();
        // Converts to a 0-based start and a count: aFrom 9 and aTo 10 give GetRange(8, 2). An
        // aFrom below 1 makes GetRange throw ArgumentOutOfRangeException.
        return Wirings.GetRange(aFrom - 1, aTo - aFrom + 1);
    }
    #endregion

    #region LeaveDialog
    /// <summary>
    /// Replaces all clusters of Verschaltung with new models built from clusterConfig: each entry
    /// yields Haeufigkeit clusters carrying its battery type, inverter type and counts. Old cluster
    /// names are kept by position unless they were the RS_System1 text. An empty clusterConfig
    /// leaves Verschaltung with no clusters at all.
    /// </summary>
    public void LeaveDialog(ClusterkonfigurationModel Verschaltung, List<Cluster> clusterConfig)
    {
        //Falls alle Systeme dieselbe Komponenteten haben nur "System" benennen
        string name = Resources.RS_System1;
        // Old names are captured before Clear so the rebuilt clusters can take them over by index.
        var namen = (from clus in Verschaltung.Clusters select clus.ClusterName).ToList();
        Verschaltung.Clusters.Clear();
        List<Cluster> grid = clusterConfig;
        if (grid.Count > 0)
        {
            // Naming rule: one entry with at most one inverter keeps the RS_System1 text. More
            // entries, more than one inverter in the first entry, or any later Haeufigkeit above 1
            // switch to the RS_Cluster pattern with a {0} number. Once switched, name stays on the
            // pattern for all following entries.
            if (grid.Count > 1 | grid[0].AnzahlWR > 1) name = Resources.RS_Cluster + " {0}";
            foreach (Cluster par in grid)
            {
                if (par.Haeufigkeit > 1) name = Resources.RS_Cluster + " {0}";
                // Numbering restarts at 1 for every entry, so two entries with Haeufigkeit 2 each
                // are numbered 1, 2, 1, 2. A Haeufigkeit of 0 or less adds no cluster for that
                // entry.
                for (int setting = 0; setting < par.Haeufigkeit; setting++)
                {
                    ClusterModel TempCluster = new ClusterModel();
                    TempCluster.ClusterName = string.Format(name, setting + 1);

                    // The property is first pointed at the battery type's own list;
                    // SetCapacityCurrentCurve then receives a point-by-point copy built below.
                    TempCluster.Batterie.BatterieDBParameter.CapacityCurrentCurve1 = par.BattType.CapacityCurrentCurve1;
                    var temp2 = new List<TupelViewModel<double, double>>();

                        foreach (var pair in par.BattType.CapacityCurrentCurve1)
                        {
                            var val = pair;
                            temp2.Add(new TupelViewModel<double, double>()
                            {
                                Value1 = val.Value1,
                                Value2 = val.Value2
                            });
                        }
                    TempCluster.Batterie.SetCapacityCurrentCurve(temp2);

                    TempCluster.Batterie.BatterieDBParameter.Anwendung = par.BattType.Anwendung;
                    TempCluster.Batterie.BatterieDBParameter.Batterietyp = par.BattType.Batterietyp;
                    TempCluster.Batterie.BatterieDBParameter.BatteryTypeId = par.BattType.BatteryTypeId;
                    TempCluster.Batterie.BatterieDBParameter.CompanyName = par.BattType.CompanyName;
                    TempCluster.Batterie.BatterieDBParameter.Construction = par.BattType.Construction;
                    TempCluster.Batterie.BatterieDBParameter.ChargeEfficiency = par.BattType.ChargeEfficiency;
                    TempCluster.Batterie.BatterieDBParameter.ConstructionId = par.BattType.ConstructionId;
                    TempCluster.Batterie.BatterieDBParameter.DischargeEfficiency = par.BattType.DischargeEfficiency;
                    TempCluster.Batterie.BatterieDBParameter.Discontinued = par.BattType.Discontinued;
                    TempCluster.Batterie.BatterieDBParameter.Gitterbauart = par.BattType.Gitterbauart;
                    TempCluster.Batterie.BatterieDBParameter.GridId = par.BattType.GridId;
                    TempCluster.Batterie.BatterieDBParameter.Height = par.BattType.Height;
                    TempCluster.Batterie.BatterieDBParameter.ID = par.BattType.ID;
                    TempCluster.Batterie.BatterieDBParameter.InternalResistance = par.BattType.InternalResistance;
                    TempCluster.Batterie.BatterieDBParameter.Length = par.BattType.Length;
                    TempCluster.Batterie.BatterieDBParameter.LifeCycles = par.BattType.LifeCycles;
                    TempCluster.Batterie.BatterieDBParameter.Name = par.BattType.Name;
                    TempCluster.Batterie.BatterieDBParameter.NumberOfCellsSerie = par.BattType.NumberOfCellsSerie;
                    TempCluster.Batterie.BatterieDBParameter.RatedVoltage = par.BattType.RatedVoltage;
                    TempCluster.Batterie.BatterieDBParameter.Selfdischarge = par.BattType.Selfdischarge;
                    TempCluster.Batterie.BatterieDBParameter.Units = par.BattType.Units;
                    TempCluster.Batterie.BatterieDBParameter.Weight = par.BattType.Weight;
                    TempCluster.Batterie.BatterieDBParameter.Width = par.BattType.Width;

                    //WR
                    TempCluster.BattWechselrichter.Parameter.AC_30MinPower = par.WRType.AC_30MinPower;
                    TempCluster.BattWechselrichter.Parameter.AC_60MinPower = par.WRType.AC_60MinPower;
                    TempCluster.BattWechselrichter.Parameter.AC_MaxGenCurrent = par.WRType.AC_MaxGenCurrent;
                    TempCluster.BattWechselrichter.Parameter.AC_RatedPower_25C = par.WRType.AC_RatedPower_25C;
                    TempCluster.BattWechselrichter.Parameter.AC_RatedVoltage = par.WRType.AC_RatedVoltage;
                    TempCluster.BattWechselrichter.Parameter.Available = par.WRType.Available;
                    TempCluster.BattWechselrichter.Parameter.Batt_MaxCurrent = par.WRType.Batt_MaxCurrent;
                    TempCluster.BattWechselrichter.Parameter.Batt_MaxInputVoltage = par.WRType.Batt_MaxInputVoltage;
                    TempCluster.BattWechselrichter.Parameter.Batt_MinInputVoltage = par.WRType.Batt_MinInputVoltage;
                    TempCluster.BattWechselrichter.Parameter.Batt_RatedInputVoltage = par.WRType.Batt_RatedInputVoltage;
                    TempCluster.BattWechselrichter.Parameter.Can1PhaseSystems = par.WRType.Can1PhaseSystems;
                    TempCluster.BattWechselrichter.Parameter.Can2PhaseSystems = par.WRType.Can2PhaseSystems;
                    TempCluster.BattWechselrichter.Parameter.Can3PhaseSystems = par.WRType.Can3PhaseSystems;
                    TempCluster.BattWechselrichter.Parameter.CompanyName = par.WRType.CompanyName;
                    TempCluster.BattWechselrichter.Parameter.Consumption_Standby = par.WRType.Consumption_Standby;
                    TempCluster.BattWechselrichter.Parameter.Consumption_WithoutLast = par.WRType.Consumption_WithoutLast;
                    TempCluster.BattWechselrichter.Parameter.ID = par.WRType.ID;
                    TempCluster.BattWechselrichter.Parameter.MaxNumberParallel1Phase = par.WRType.MaxNumberParallel1Phase;
                    TempCluster.BattWechselrichter.Parameter.MaxNumberParallel2Phase = par.WRType.MaxNumberParallel2Phase;
                    TempCluster.BattWechselrichter.Parameter.MaxNumberParallel3Phase = par.WRType.MaxNumberParallel3Phase;
                    TempCluster.BattWechselrichter.Parameter.Name = par.WRType.Name;
                    TempCluster.BattWechselrichter.Parameter.Units = par.WRType.Units;

                    // Efficiency points are copied into new objects, as in CopyCluster, so the new
                    // cluster shares no points with WRType.
                    var temp = new List<TupelViewModel<double, double>>();

                    foreach (var pair in par.WRType.EfficiencyCalc1)
                    {
                        var val = pair;
                        temp.Add(new TupelViewModel<double, double>()
                        {
                            Value1 = val.Value1,
                            Value2 = val.Value2
                        });
                    }
                    TempCluster.BattWechselrichter.Parameter.EfficiencyCalc1 = temp;

                    TempCluster.AnzahlWR.Value = par.AnzahlWR;
                    TempCluster.AnzahlBattReihe = par.Battnumber_Serie;
                    // The total battery count is parallel strings times batteries per string.
                    // Example: 3 parallel by 4 in series gives 12, and AnzahlBattReihe is set to
                    // 4.
                    TempCluster.AnzahlBatt.Value = par.Battnumber_Parallel * par.Battnumber_Serie;
                            
                    Verschaltung.Clusters.Add(TempCluster);
                    // n is the new cluster's position in the rebuilt list and selects the old name
                    // at the same position.
                    int n = Verschaltung.Clusters.IndexOf(TempCluster);
                    if (namen.Count > n)
                    {
                        // A previous custom name replaces the generated one; a previous RS_System1
                        // name is dropped, so the generated name stays.
                        if (namen[n] != Resources.RS_System1)
                            TempCluster.ClusterName = namen[n];
                        if (n == 0)
                            if (TempCluster.ClusterName == Resources.RS_System1 & name != Resources.RS_System1)
                                TempCluster.ClusterName = name;
                    }
                }
            }
        }
        // Program settings are saved on every call, even when clusterConfig was empty.
        QuareTix.PV.Main.ProgramConfiguration.IniObj.Instance.Save();
    }
    #endregion
}
