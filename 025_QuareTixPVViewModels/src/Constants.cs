namespace QuareTix.PV.ViewModels
{
    /// <summary>
    /// Fixed texts and IDs of the view models.
    /// </summary>
    public static class Constants
    {
        public const string ConsumptionPerAnnual = "kWh/a";
    }

    /// <summary>
    /// Unit label of a new tariff: the label the tariff service shows for the stored unit "ct/kWh".
    /// </summary>
    public static class CurrencyUnit
    {
        public const string Default = Resource.RS_Monat;
    }

    /// <summary>
    /// IDs of the default (Canadian) production tariff and its country and state.
    /// </summary>
    public static class DefaultTariffs
    {
        public const string CANADA_TARIFF = "{6A1C52E4-3B0D-4C5E-9A43-5E8B2F1D7C01}";
        public const string CANADA = "{6A1C52E4-3B0D-4C5E-9A43-5E8B2F1D7C02}";
        public const string NO_STATE = "{6A1C52E4-3B0D-4C5E-9A43-5E8B2F1D7C03}";
        public const string CANADA_ISO = "CA";
    }
}
