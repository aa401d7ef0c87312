namespace QuareTix.PV.Main.Inverter
{
    /// <summary>
    /// Element names of an inverter's dimensioning rules (XML in the product database).
    /// </summary>
    static class ClientExtensions
    {
        /// <summary>Boolean: the inverter's MPP trackers must be wired alike.</summary>
        public const string SymetricalConnectionGroup = "symetricalConnectionGroup";
    }
}
