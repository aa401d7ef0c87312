/*
 * Holds the database IDs of the standard load profiles as string constants, written as braced GUID
 * text. Being const, the values are compiled into every caller, so changing one requires the
 * callers to be rebuilt. Each value has to equal, as text, the ID stored for its profile.
 */
namespace QuareTix.PV.Calculation
{
    /// <summary>
    /// IDs of the standard load profiles held in the consumption database (ImportedConsumption.ID).
    /// </summary>
    public static class ConsumptionConsts
    {
        /// <summary>
        /// The 26 values all differ from one another, so no two profiles share an ID.
        /// </summary>
        public const string ContentGo = "{3C1D6E20-5A7B-4F0E-8C2D-000000000001}";
        public const string ContentG1 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000002}";
        public const string ContentG2 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000003}";
        public const string ContentG3 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000004}";
        public const string ContentG4 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000005}";
        public const string ContentG5 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000006}";
        public const string ContentG6 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000007}";
        public const string ContentGCombined = "{3C1D6E20-5A7B-4F0E-8C2D-000000000008}";
        /// <summary>
        /// Profiles whose names start with H follow.
        /// </summary>
        public const string ContentH0 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000009}";
        public const string ContentH1Person = "{3C1D6E20-5A7B-4F0E-8C2D-00000000000A}";
        public const string ContentH2Persons = "{3C1D6E20-5A7B-4F0E-8C2D-00000000000B}";
        public const string ContentH2Personen1Child = "{3C1D6E20-5A7B-4F0E-8C2D-00000000000C}";
        public const string ContentH2Personen2Child = "{3C1D6E20-5A7B-4F0E-8C2D-00000000000D}";
        /// <summary>
        /// Heatpump stands alone between the H and L groups.
        /// </summary>
        public const string ContentHeatpump = "{3C1D6E20-5A7B-4F0E-8C2D-00000000000E}";
        /// <summary>
        /// Profiles whose names start with L follow; names such as ContentLGoverment are used as
        /// they are spelled.
        /// </summary>
        public const string ContentL0 = "{3C1D6E20-5A7B-4F0E-8C2D-00000000000F}";
        public const string ContentL1 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000010}";
        public const string ContentL2 = "{3C1D6E20-5A7B-4F0E-8C2D-000000000011}";
        public const string ContentLBarber = "{3C1D6E20-5A7B-4F0E-8C2D-000000000012}";
        public const string ContentLFarm = "{3C1D6E20-5A7B-4F0E-8C2D-000000000013}";
        public const string ContentLFarmTwo = "{3C1D6E20-5A7B-4F0E-8C2D-000000000014}";
        public const string ContentLFarms = "{3C1D6E20-5A7B-4F0E-8C2D-000000000015}";
        public const string ContentLGoverment = "{3C1D6E20-5A7B-4F0E-8C2D-000000000016}";
        public const string ContentLMovies = "{3C1D6E20-5A7B-4F0E-8C2D-000000000017}";
        public const string ContentLOven = "{3C1D6E20-5A7B-4F0E-8C2D-000000000018}";
        public const string ContentLRestaurant = "{3C1D6E20-5A7B-4F0E-8C2D-000000000019}";
        public const string ContentLWaste = "{3C1D6E20-5A7B-4F0E-8C2D-00000000001A}";
    }
}
