/*
 * Holds the figures needed to check one MPP tracker against DC limits. The computed properties
 * read Modul, Mpp and MppWrapper on every access, so those fields must be set first. OneMpp
 * chooses between the inverter-wide DC limits and the wrapper's limits.
 */
using QuareTix.PV.Contracts.Model;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.GUI
{
    public class MppPruefungDTO
    {
        public MPPTracker Mpp;
        public MppWrapper MppWrapper;
        public double MaxDcPower;
        public double MaxDcCurrent;
        public double MaxDcVoltage;
        public Products_PVModule Modul;
        public bool OneMpp;
        public double ULeer;
        public double MaxStrom => OneMpp ? MaxDcCurrent : MppWrapper.MaxCurrent;
        public double MaxLeistung => OneMpp ? MaxDcPower : MppWrapper.MaxPower;
        public double StromImGenerator => Modul.StromImMpp() * Mpp.Strings;
        public double Generatorleistung => Modul.CalcGeneratorleistung(Mpp.AnzahlModule);
        public ModuleArea area;
    }
}
