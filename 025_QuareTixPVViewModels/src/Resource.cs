namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Texts of the view models (the resource file is absent; plain English texts).
    /// </summary>
    internal static class Resource
    {
        public const string RS_Monat = "Monat";
        public const string RS_Gewerbe = "Commercial";
        public const string RS_Privat = "Residential";

        public static class Strings
        {
            public const string DefaultInstallationType = "All";
            public const string DefaultTariffName = "Feed-in tariff";
        }

        public static class Names
        {
            public const string COUNTRY_CANADA = "Canada";
            public const string STATE_NONE = "None";
        }
    }
}
