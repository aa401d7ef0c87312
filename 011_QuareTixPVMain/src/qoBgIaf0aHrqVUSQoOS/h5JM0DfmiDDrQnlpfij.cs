using QuareTix.PV.Main.ErrorHandling;

namespace VnyjD6fax8NoMQRWMXV
{
    /// <summary>
    /// Evaluator of the variant generator: fills the rating figures of an automatic wiring
    /// variant (the estimate checks under the names the generator calls).
    /// </summary>
    class h5JM0DfmiDDrQnlpfij : ErrorChecksListEstimate
    {
        public h5JM0DfmiDDrQnlpfij(QuareTix.PV.Main.Inverter.PvSystem system, QuareTix.PV.Main.PvField.ModuleAreaList areas)
            : base(system, areas)
        {
        }

        /// <summary>Module areas of the variant.</summary>
        public void TyPQlIpAgLq(QuareTix.PV.Main.PvField.ModuleAreaList areas)
        {
            ModuleAreaList = areas;
        }

        /// <summary>Fills counts, type count, sort key and efficiency loss of the variant.</summary>
        public void iTUQlb4NDwf(QuareTix.PV.Main.Inverter.AutomaticPvSystem system)
        {
            CreateMPPListFromWRList(system);
        }
    }
}
