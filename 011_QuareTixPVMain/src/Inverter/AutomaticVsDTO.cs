namespace QuareTix.PV.Main.Inverter
{
    using System.Collections.Generic;
    using QuareTix.PV.Main.PvField;

    public class AutomaticVsDTO
    {
        /// <summary>Gets or sets the module areas for the VSD.</summary>
        public ModuleAreaList ModuleAreas { get; set; }

        /// <summary>Gets or sets the inverters to be used.</summary>
        public List<QuareTix.PV.Contracts.Model.Products_PVInvGridConn> Inverters { get; set; }

        /// <summary>
        /// All three helpers read ModuleAreas directly, so they need it to be set; Area also needs
        /// at least one entry.
        /// </summary>
        public bool OneArea { get { return ModuleAreas.Count == 1; } }

        public ModuleArea Area { get { return ModuleAreas[0]; } }

        public int AreasCount { get { return ModuleAreas.Count; } }
    }
}
