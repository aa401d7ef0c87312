using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.PvField;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Module area table of the inverter page (<see cref="ModuleAreaGrid"/> under the names the
    /// page calls).
    /// </summary>
    class ModuleAreaTable : ModuleAreaGrid
    {
        public void FillTable(IInverterView view, ModuleAreaList areas)
        {
            FillModTab(view, areas);
        }
    }
}
