/*
 * Carries one request for the controller's voltage calculation, namely a module area, an ID and
 * six numbers, which ProcessModuleAreaFactory also joins into its cache key.
 */
using System;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    public class PruefstellenDTO
    {
        public ModuleArea Modulflaeche { get; set; }

        public Guid ModulId { get; set; }
        public double TLeer { get; set; }
        public double GLeer { get; set; }
        public double TMax { get; set; }
        public double GMax { get; set; }
        public double TMin { get; set; }
        public double GMin { get; set; }
    }
}
