using System;

namespace QuareTix.Common
{
    /// <summary>
    /// IDs of the default records of the product database: the prototypes that new products,
    /// projects and tariffs start from, and the economy ids that stand for the default analysis.
    /// </summary>
    public static class DBQuareTixDefaults
    {
        public static readonly Guid Company = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e01");
        public static readonly Guid PvModule = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e02");
        public static readonly Guid CellType = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e03");
        public static readonly Guid InvGridCon = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e04");
        public static readonly Guid Bat = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e05");
        public static readonly Guid BatInv = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e06");
        public static readonly Guid BatSystem = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e07");
        public static readonly Guid Generator = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e08");

        public static readonly Guid DemandTariff = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e10");
        public static readonly Guid DemandTariffAUT = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e12");
        public static readonly Guid DemandTariffUK = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e14");
        public static readonly Guid DemandTariffUSA = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e15");

        public static readonly Guid ProductionTariff = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e20");
        public static readonly Guid ProductionTariffAUT = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e22");
        public static readonly Guid ProductionTariffUK = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e24");
        public static readonly Guid ProductionTariffUSA = new Guid("5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e25");

        /// <summary>Company IDs (as text) of the inverter maker whose devices are filtered by AC voltage.</summary>
        public const string SMA230ACID = "5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e30";
        public const string SMA120ac = "5d0c3a6e-2f41-4b8a-9c1e-7a2b4f6d8e31";

        /// <summary>Economy id of the default analysis ("00", "01" or "02" in SystemAndEconomySelect).</summary>
        public const string EconomyUseDefaultValues = "00";

        /// <summary>Economy id that old projects store for the former (Delphi) economy calculation.</summary>
        public const string EconomyUseDelphi = "-1";
    }
}
