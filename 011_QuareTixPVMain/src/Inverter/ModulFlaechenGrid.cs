using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Module area list of the wiring result dialog (the module area table without a page
    /// behind it).
    /// </summary>
    class ModulFlaechenGrid : ModuleAreaGrid
    {
        /// <summary>One row per area: name, module count, info icon, module and power.</summary>
        public void FillList(ModuleAreaList areas)
        {
            CreateEmptyModuleAreaTable(areas);
        }
    }
}
