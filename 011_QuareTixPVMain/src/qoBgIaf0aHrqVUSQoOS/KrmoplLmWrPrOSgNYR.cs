using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Inverter;
using QuareTix.PV.Main.PvField;

namespace gsnarjfwlml3uNOXTSp
{
    /// <summary>
    /// Module area table of the inverter page (<see cref="ModuleAreaGrid"/> under the names the
    /// page calls).
    /// </summary>
    class KrmoplLmWrPrOSgNYR : ModuleAreaGrid
    {
        public void X6uABa8Y88(IInverterView view, ModuleAreaList areas)
        {
            FillModTab(view, areas);
        }
    }
}
