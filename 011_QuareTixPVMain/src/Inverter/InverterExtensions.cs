/*
 * Exposes an inverter product's raw ParalellOperating value as the typed
 * InverterWrapper.Parallelbetrieb enum through an extension method.
 */
namespace QuareTix.PV.Main.Inverter
{
    using QuareTix.PV.Contracts.Model;

    public static class InverterExtensions 
    {
        public static InverterWrapper.Parallelbetrieb Parallelbetrieb(this Products_PVInvGridConn inverter)
        {
            return (InverterWrapper.Parallelbetrieb)inverter.ParalellOperating.Value;
        }
    } // class InverterExtensions
}
