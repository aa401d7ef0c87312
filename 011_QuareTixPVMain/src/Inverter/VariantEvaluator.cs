using QuareTix.PV.Main.ErrorHandling;

namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Evaluator of the variant generator: fills the rating figures of an automatic wiring
    /// variant (the estimate checks under the names the generator calls).
    /// </summary>
    class VariantEvaluator : ErrorChecksListEstimate
    {
        public VariantEvaluator(QuareTix.PV.Main.Inverter.PvSystem system, QuareTix.PV.Main.PvField.ModuleAreaList areas)
            : base(system, areas)
        {
        }

        /// <summary>Module areas of the variant.</summary>
        public void SetModuleAreas(QuareTix.PV.Main.PvField.ModuleAreaList areas)
        {
            ModuleAreaList = areas;
        }

        /// <summary>Fills counts, type count, sort key and efficiency loss of the variant.</summary>
        public void Evaluate(QuareTix.PV.Main.Inverter.AutomaticPvSystem system)
        {
            CreateMPPListFromWRList(system);
        }
    }
}
