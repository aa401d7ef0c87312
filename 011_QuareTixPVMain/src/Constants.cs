namespace QuareTix.PV.Main
{
    /// <summary>
    /// Fixed values shared by the pages and models (partial: each area adds its own piece).
    /// </summary>
    public static partial class Constants
    {
        /// <summary>
        /// Part of the id of the system types with 3D design (Authorization/SystemAndEconomySelect:
        /// 112, 113, 114), by which the system page tells them from the others.
        /// </summary>
        public const string SpecialSign3D = "11";

        /// <summary>Quantity "elektrische Leistung" of the unit catalogue (026 Quantity.Leistung): generator power.</summary>
        public const string UnitGroupIdGeneratorleistung = "ef76b5bc-e2b3-432e-9df9-e0d52ca55b51";
    }
}
